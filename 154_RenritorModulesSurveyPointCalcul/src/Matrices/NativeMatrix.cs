/*
 * Keeps matrices in unmanaged memory. Create allocates a handle and a zero-filled block of
 * elements stored row after row, Get and Set index that block, and Destroy frees both allocations.
 * Add, Subtract, Multiply and Scale never change their inputs; each allocates a new result that
 * must later go through Destroy. Type names are unmanaged strings from a process-wide cache, so
 * handles compare them by pointer.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Renritor.Modules.Survey.PointCalculation.Exceptions;

namespace Renritor.Modules.Survey.PointCalculation.Matrices
{
	/// <summary>A matrix in unmanaged memory: its size, its type's name and its elements row by row.</summary>
	internal unsafe struct NativeMatrixHandle
	{
		public ulong Rows;
		public ulong Columns;
		public sbyte* TypeName;
		public double* Data;
	}

	/// <summary>
	/// The matrix library behind <see cref="Matrix"/>: creates, reads, writes and releases
	/// matrices in unmanaged memory, and adds, subtracts, multiplies and scales them into new ones.
	/// A sum or difference of two symmetric matrices is symmetric; every other result is general.
	/// </summary>
	internal static unsafe class NativeMatrixFunctions
	{
		/// <summary>
		/// One unmanaged string per name means equal names give equal pointers, which is what
		/// Combine relies on; the strings are never freed.
		/// </summary>
		private static readonly Dictionary<string, IntPtr> typeNames = new Dictionary<string, IntPtr>();

		/// <summary>The type name's unmanaged string, made once for the life of the process.</summary>
		public static sbyte* TypeName(string name)
		{
			lock (typeNames)
			{
				IntPtr pointer;
				if (!typeNames.TryGetValue(name, out pointer))
				{
					pointer = Marshal.StringToHGlobalAnsi(name);
					typeNames.Add(name, pointer);
				}
				return (sbyte*)pointer;
			}
		}

		public static NativeMatrixHandle* Create(sbyte* typeName, ulong rows, ulong columns)
		{
			// Rows is known to be nonzero before the division. The last check keeps rows * columns
			// at or below int.MaxValue: with rows 2, columns above 1,073,741,823 are rejected.
			if (rows == 0 || columns == 0 || rows > int.MaxValue || columns > int.MaxValue / rows)
			{
				throw new MatrixException("Cannot create a matrix of {0} x {1}!", new[] { rows.ToString(), columns.ToString() });
			}
			NativeMatrixHandle* matrix = (NativeMatrixHandle*)Marshal.AllocHGlobal(sizeof(NativeMatrixHandle));
			matrix->Rows = rows;
			matrix->Columns = columns;
			matrix->TypeName = typeName;
			ulong count = rows * columns;
			// With count at most int.MaxValue, count * 8 bytes fits in a long.
			matrix->Data = (double*)Marshal.AllocHGlobal((IntPtr)(long)(count * sizeof(double)));
			// Marshal.AllocHGlobal leaves the memory uninitialized, so every element is set to 0.0
			// here.
			for (ulong i = 0; i < count; i++)
			{
				matrix->Data[i] = 0.0;
			}
			return matrix;
		}

		public static void Destroy(NativeMatrixHandle* matrix)
		{
			// Data is freed first because its pointer is read from the handle.
			Marshal.FreeHGlobal((IntPtr)matrix->Data);
			Marshal.FreeHGlobal((IntPtr)matrix);
		}

		public static sbyte* GetTypeName(NativeMatrixHandle* matrix)
		{
			return matrix->TypeName;
		}

		public static double Get(NativeMatrixHandle* matrix, ulong row, ulong column)
		{
			// Row-major: in a 3 x 4 matrix, [1, 2] is element 1 * 4 + 2 = 6. There is no bounds
			// check here; the Matrix indexer checks indexes first.
			return matrix->Data[row * matrix->Columns + column];
		}

		public static void Set(NativeMatrixHandle* matrix, ulong row, ulong column, double value)
		{
			matrix->Data[row * matrix->Columns + column] = value;
		}

		public static NativeMatrixHandle* Add(NativeMatrixHandle* one, NativeMatrixHandle* two)
		{
			return Combine(one, two, 1.0);
		}

		public static NativeMatrixHandle* Subtract(NativeMatrixHandle* one, NativeMatrixHandle* two)
		{
			return Combine(one, two, -1.0);
		}

		public static NativeMatrixHandle* Multiply(NativeMatrixHandle* one, NativeMatrixHandle* two)
		{
			// A 2 x 3 times a 3 x 4 matrix gives a 2 x 4 result, and each entry sums the 3
			// products over k.
			NativeMatrixHandle* result = Create(TypeName("general"), one->Rows, two->Columns);
			for (ulong i = 0; i < one->Rows; i++)
			{
				for (ulong j = 0; j < two->Columns; j++)
				{
					double sum = 0.0;
					for (ulong k = 0; k < one->Columns; k++)
					{
						sum += Get(one, i, k) * Get(two, k, j);
					}
					Set(result, i, j, sum);
				}
			}
			return result;
		}

		public static NativeMatrixHandle* Scale(NativeMatrixHandle* matrix, double scalar)
		{
			// The result keeps the input's type name.
			NativeMatrixHandle* result = Create(matrix->TypeName, matrix->Rows, matrix->Columns);
			for (ulong i = 0, count = matrix->Rows * matrix->Columns; i < count; i++)
			{
				result->Data[i] = matrix->Data[i] * scalar;
			}
			return result;
		}

		private static NativeMatrixHandle* Combine(NativeMatrixHandle* one, NativeMatrixHandle* two, double sign)
		{
			// Two symmetric matrices give a symmetric result; mixed types give a general one. A
			// sign of 1 adds and -1 subtracts.
			sbyte* type = one->TypeName == two->TypeName ? one->TypeName : TypeName("general");
			NativeMatrixHandle* result = Create(type, one->Rows, one->Columns);
			for (ulong i = 0, count = one->Rows * one->Columns; i < count; i++)
			{
				result->Data[i] = one->Data[i] + sign * two->Data[i];
			}
			return result;
		}
	}
}
