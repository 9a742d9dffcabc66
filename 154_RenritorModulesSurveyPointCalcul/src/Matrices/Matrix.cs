/*
 * Wraps a pointer to an unmanaged matrix handle in a disposable managed object. The arithmetic
 * operators check shapes in managed code first, then call NativeMatrixFunctions and wrap the
 * returned handle in a new Matrix. That Matrix's type is looked up in the shared static _types
 * table by the handle's type name. Each instance caches a symmetry flag. ToString(row) formats a
 * single row, and ToString and Dump reuse it row by row. The finalizer and Dispose both end in
 * DisposeUnmanaged.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Renritor.Modules.Survey.PointCalculation.Exceptions;
using System.IO;

namespace Renritor.Modules.Survey.PointCalculation.Matrices
{
	public partial class Matrix : IDisposable
	{
		/// <summary>
		/// Create a matrix instance (not cpp matrix instance)
		/// </summary>
		/// <param name="type">The matrix type.</param>
		/// <param name="rows">Row number of the matrix.</param>
		/// <param name="columns">Column number of the matric.</param>
		public static Matrix CreateMatrix(MatrixType type, int rows, int columns)
		{
			// The int arguments are converted to ulong unchecked, so -1 would become
			// 18446744073709551615 rather than raise an error here.
			Matrix matrix = Matrix.CreateMatrix(type, (ulong)rows, (ulong)columns);
			return matrix;
		}

		/// <summary>
		/// This is a relative path, so Dump() writes into the process's current working directory.
		/// </summary>
		private static string _dumpPath = "dump.txt";

		private MatrixType _matrixType;

		private unsafe NativeMatrixHandle* _matrix;

		/// <summary>
		/// This is the absolute tolerance IsZero uses. Values strictly between -epsino and +epsino
		/// count as zero.
		/// </summary>
		private static double epsino = 2.2204460492503130808472633361816E-16;

		public unsafe MatrixType Type { get { return _matrixType; } }

		private SymmetricFlag _hasSymmetricFlag;

		private static Dictionary<string, MatrixType> _types = AddTypes();

		/// <summary>
		/// The attribute names the compiled indexer "Data", the name that other .NET languages see
		/// for it.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("Data")]
		public unsafe double this[int row, int column]
		{
			get { return this[(ulong)row, (ulong)column]; }
			set { this[(ulong)row, (ulong)column] = value; }
		}

		public unsafe bool IsSymmetric
		{
			get
			{
				bool result = true;
				// A cached NO answers at once. Any other flag value triggers a full rescan, which
				// sets NO for non-square shapes and YES on success.
				if (_hasSymmetricFlag == SymmetricFlag.NO)
				{
					result = false;
				}
				else
				{
					ulong rows = this.Rows;
					ulong columns = this.Columns;

					if (rows != columns)
					{
						_hasSymmetricFlag = SymmetricFlag.NO;
						result = false;
					}

					for (ulong i = 0; result && i < rows; i++)
					{
						for (ulong j = 0; j < columns; j++)
						{
							// Entries are compared within tolerance. For example, 0.1+0.2 against
							// 0.3 differs by about 5.55e-17, which is below epsino, so the pair
							// counts as equal.
							if (!IsZero(this[i, j] - this[j, i]))
							{
								result = false;
							}
						}
					}

					if (result == true)
					{
						_hasSymmetricFlag = SymmetricFlag.YES;
					}
				}

				return result;
			}
		}

		public static unsafe Matrix operator +(Matrix one, Matrix two)
		{
			// Both operands must have identical row and column counts. The result wraps a new
			// handle, which the caller owns and should dispose.
			if (!IsEquare(one, two))
			{
				throw new MatrixException("Specified matrix cannot be added!");
			}

			Matrix matrix;
			NativeMatrixHandle* impl = NativeMatrixFunctions.Add(one._matrix, two._matrix);
			matrix = new Matrix(impl);
			return matrix;
		}

		public static unsafe Matrix operator -(Matrix one, Matrix two)
		{
			if (!IsEquare(one, two))
			{
				throw new MatrixException("Specified matrix cannot be substracted!");
			}

			Matrix matrix;
			NativeMatrixHandle* impl = NativeMatrixFunctions.Subtract(one._matrix, two._matrix);
			matrix = new Matrix(impl);
			return matrix;
		}

		public static unsafe Matrix operator *(Matrix one, Matrix two)
		{
			// Only the inner dimensions must agree. For example, 2x3 times 3x4 passes the check
			// and should give a 2x4 result.
			if (!MatrixMutiplicable(one, two))
			{
				throw new MatrixException("Specified matrix cannot be multiplied!");
			}

			Matrix matrix;
			NativeMatrixHandle* impl = NativeMatrixFunctions.Multiply(one._matrix, two._matrix);
			matrix = new Matrix(impl);
			return matrix;
		}

		public static Matrix operator *(double scalar, Matrix one)
		{
			// Reuses the matrix-times-scalar operator so that both operand orders give the same
			// result.
			Matrix matrix = one * scalar;
			return matrix;
		}

		public override bool Equals(object obj)
		{
			bool result;
			Matrix matrix;
			System.Type type = null;
			matrix = null;
			if (null == obj)
			{
				result = false;
			}
			else
			{
				type = obj.GetType();
				// The exact type is compared, so an instance of a derived class never equals a
				// Matrix here.
				if (!type.Equals(typeof(Matrix)))
				{
					result = false;
				}
				else
				{
					matrix = (Matrix)obj;
					result = this == matrix;
				}
			}
			return result;
		}

		public static bool operator !=(Matrix one, Matrix two)
		{
			return !(one == two);
		}

		public static bool IsZero(double value)
		{
			bool result;
			if (value < epsino && value > -epsino)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			return result;
		}

		public string ToString(ulong row)
		{
			StringBuilder sb = null;
			if (!IsNull())
			{
				throw new MatrixException("The matrix is null!");
			}

			sb = new StringBuilder();
			ulong colums = this.Columns;
			if (colums >= 0)
			{
				// Element 0 is written without a separator and each later element gets a leading
				// space. A row of 1, 2.5 and 3 gives "1 2.5 3", formatted in the current culture.
				double x = this[row, 0UL];
				sb.Append(x.ToString());
			}
			for (ulong i = 1; i < colums; i++)
			{
				sb.Append(" ");
				double x = this[row, i];
				sb.Append(x.ToString());
			}
			String output = sb.ToString();
			return output;
		}

		public override string ToString()
		{
			StringBuilder sb = null;
			if (!IsNull())
			{
				throw new MatrixException("The matrix is null!");
			}

			sb = new StringBuilder();
			ulong row = this.Rows;
			string result;
			for (ulong r = 0; r < row; r++)
			{
				sb.Append(this.ToString(r));
				sb.Append("\n");
			}

			result = sb.ToString();
			return result;
		}

		public void Dump(string path)
		{
			StreamWriter sw = null;
			if (!IsNull())
			{
				throw new MatrixException("The matrix is null!");
			}

			// Opening the StreamWriter this way replaces any existing file at path instead of
			// appending to it.
			sw = new StreamWriter(path);
			for (ulong row = this.Rows, r = 0; r < row; r++)
			{
				sw.Write(this.ToString(r));
				sw.Write("\n");
			}

			sw.Close();
		}

		public void Dump()
		{
			Dump(_dumpPath);
		}

		~Matrix()
		{
			Dispose(false);
		}

		private unsafe Matrix(NativeMatrixHandle* impl)
		{
			_matrix = impl;
			// The Dictionary indexer throws KeyNotFoundException if the handle's type name has no
			// entry in _types.
			_matrixType = _types[new string(NativeMatrixFunctions.GetTypeName(impl))];
		}

		private bool IndexesExist(ulong row, ulong column)
		{
			bool result;
			// The check passes only if row < Rows and column < Columns. On a 3x2 matrix, (2,1)
			// passes and (2,2) fails.
			if (row < 0 || column < 0 || (row >= Rows || column >= Columns))
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// This returns true when a handle is present and false when _matrix is null. ToString and
		/// Dump throw on false.
		/// </summary>
		private unsafe bool IsNull()
		{
			bool result;
			if (_matrix == null)
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		private static bool IsSquare(Matrix matrix)
		{
			bool result;
			// Casting to object compares references, which bypasses any user-defined == operator
			// for Matrix.
			if (null == (object)matrix)
			{
				result = false;
			}
			else if (matrix.Rows != matrix.Columns)
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		private static bool IsEquare(Matrix one, Matrix two)
		{
			bool result;
			if (null == (object)one || null == (object)two)
			{
				result = false;
			}
			else if (one.Rows != two.Rows || one.Columns != two.Columns)
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		private static bool MatrixMutiplicable(Matrix one, Matrix two)
		{
			bool result;
			if (null == (object)one || null == (object)two)
			{
				result = false;
			}
			else if (one.Columns != two.Rows)
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// Both products must be defined, so the shapes must be m x n and n x m. A 2x3 with a 3x2
		/// passes; a 2x3 with a 3x4 fails.
		/// </summary>
		private static bool IsMutiplicationValid(Matrix one, Matrix two)
		{
			bool result;
			if (null == (object)one || null == (object)two)
			{
				result = false;
			}
			else if (one.Columns != two.Rows)
			{
				result = false;
			}
			else if (one.Rows != two.Columns)
			{
				result = false;
			}
			else
			{
				result = true;
			}
			return result;
		}

		private void DisposeManaged()
		{
			DisposeUnmanaged();
		}

		/// <summary>
		/// Both branches reach DisposeUnmanaged. disposing is true from Dispose() and false from
		/// the finalizer.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (disposing)
			{
				DisposeManaged();
			}
			else
			{
				DisposeUnmanaged();
			}
		}

		public void Dispose()
		{
			Dispose(true);
			// Disposal has already run, so suppressing the finalizer keeps it from calling
			// Dispose(false) a second time.
			GC.SuppressFinalize(this);
		}
	}
}
