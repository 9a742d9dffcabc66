using System;
using System.Collections.Generic;
using Renritor.Modules.Survey.PointCalculation.Exceptions;

namespace Renritor.Modules.Survey.PointCalculation.Matrices
{
	/// <summary>Kinds of matrix: general (every element stored) or symmetric (setting [i, j] sets [j, i]).</summary>
	public enum MatrixType
	{
		General,
		Symmetric
	}

	/// <summary>
	/// Whether the matrix is known not to be symmetric (NO) or is checked when asked (YES, where
	/// every matrix starts).
	/// </summary>
	internal enum SymmetricFlag
	{
		YES,
		NO,
		UNKNOWN
	}

	/// <summary>
	/// The members over the matrix memory (see NativeMatrixFunctions): creation by type, the
	/// element indexer, sizes, equality, scalar product and release.
	/// </summary>
	public partial class Matrix
	{
		public static unsafe Matrix CreateMatrix(MatrixType type, ulong rows, ulong columns)
		{
			if (type == MatrixType.Symmetric && rows != columns)
			{
				throw new MatrixException("A symmetric matrix must be square!");
			}
			Matrix matrix = new Matrix(NativeMatrixFunctions.Create(NativeMatrixFunctions.TypeName(TypeKey(type)), rows, columns));
			return matrix;
		}

		public unsafe ulong Rows
		{
			get { return _matrix->Rows; }
		}

		public unsafe ulong Columns
		{
			get { return _matrix->Columns; }
		}

		[System.Runtime.CompilerServices.IndexerName("Data")]
		public unsafe double this[ulong row, ulong column]
		{
			get
			{
				CheckIndexes(row, column);
				return NativeMatrixFunctions.Get(_matrix, row, column);
			}
			set
			{
				CheckIndexes(row, column);
				NativeMatrixFunctions.Set(_matrix, row, column, value);
				if (_matrixType == MatrixType.Symmetric)
				{
					NativeMatrixFunctions.Set(_matrix, column, row, value);
				}
			}
		}

		public static unsafe Matrix operator *(Matrix one, double scalar)
		{
			if (null == (object)one)
			{
				throw new MatrixException("Specified matrix cannot be multiplied!");
			}
			return new Matrix(NativeMatrixFunctions.Scale(one._matrix, scalar));
		}

		/// <summary>Same size and every element equal within <see cref="IsZero"/>'s tolerance.</summary>
		public static bool operator ==(Matrix one, Matrix two)
		{
			if (ReferenceEquals(one, two))
			{
				return true;
			}
			if (!IsEquare(one, two))
			{
				return false;
			}
			for (ulong i = 0; i < one.Rows; i++)
			{
				for (ulong j = 0; j < one.Columns; j++)
				{
					if (!IsZero(one[i, j] - two[i, j]))
					{
						return false;
					}
				}
			}
			return true;
		}

		public override int GetHashCode()
		{
			return (int)(Rows * 31 + Columns);
		}

		private void CheckIndexes(ulong row, ulong column)
		{
			if (!IndexesExist(row, column))
			{
				throw new MatrixException("Index [{0}, {1}] lies outside the matrix!", new[] { row.ToString(), column.ToString() });
			}
		}

		private static string TypeKey(MatrixType type)
		{
			return type == MatrixType.Symmetric ? "symmetric" : "general";
		}

		private static Dictionary<string, MatrixType> AddTypes()
		{
			Dictionary<string, MatrixType> types = new Dictionary<string, MatrixType>();
			types.Add(TypeKey(MatrixType.General), MatrixType.General);
			types.Add(TypeKey(MatrixType.Symmetric), MatrixType.Symmetric);
			return types;
		}

		private unsafe void DisposeUnmanaged()
		{
			if (_matrix != null)
			{
				NativeMatrixFunctions.Destroy(_matrix);
				_matrix = null;
			}
		}
	}
}
