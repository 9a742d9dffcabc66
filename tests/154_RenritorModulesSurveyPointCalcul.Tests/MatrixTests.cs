/*
 * Exercises the survey Matrix class. Make fills a General matrix row by row. The tests compare
 * results through ToString, which writes the values separated by spaces with a newline after each
 * row. They also check that mismatched shapes and out-of-range indices throw MatrixException, that
 * equality compares shape and elements, that symmetric storage mirrors what is written, and what
 * Dump writes.
 */
using System.IO;
using Renritor.Modules.Survey.PointCalculation.Exceptions;
using Renritor.Modules.Survey.PointCalculation.Matrices;
using Xunit;

namespace Renritor.Modules.Survey.PointCalculation.Tests
{
    /// <summary>The survey point matrices: arithmetic, equality, symmetry, text.</summary>
    public class MatrixTests
    {
        private static Matrix Make(int rows, int columns, params double[] values)
        {
            Matrix matrix = Matrix.CreateMatrix(MatrixType.General, rows, columns);
            for (int i = 0; i < values.Length; i++)
                matrix[i / columns, i % columns] = values[i];
            return matrix;
        }

        [Fact]
        public void AddsSubtractsMultipliesAndScales()
        {
            Matrix a = Make(2, 3, 1, 2, 3, 4, 5, 6);
            Matrix b = Make(3, 2, 7, 8, 9, 10, 11, 12);

            // Rows times columns: 1·7+2·9+3·11 = 58, 1·8+2·10+3·12 = 64, 4·7+5·9+6·11 = 139,
            // 4·8+5·10+6·12 = 154.
            Assert.Equal("58 64\n139 154\n", (a * b).ToString());
            Assert.Equal("2 4 6\n8 10 12\n", (a + a).ToString());
            Assert.Equal("0 0 0\n0 0 0\n", (a - a).ToString());
            Assert.Equal("0.5 1 1.5\n2 2.5 3\n", (0.5 * a).ToString());
            // 2×3 plus 3×2 has mismatched shapes; a·a needs 3 rows to match a's 3 columns but has
            // 2; row index 2 is out of range.
            Assert.Throws<MatrixException>(() => a + b);
            Assert.Throws<MatrixException>(() => a * a);
            Assert.Throws<MatrixException>(() => a[2, 0]);
        }

        [Fact]
        public void EqualityComparesTheElements()
        {
            Matrix a = Make(2, 2, 1, 2, 3, 4);
            Assert.True(a == Make(2, 2, 1, 2, 3, 4));
            Assert.True(a.Equals(Make(2, 2, 1, 2, 3, 4)));
            Assert.True(a != Make(2, 2, 1, 2, 3, 5));
            // The same four values in a 1×4 shape are not equal.
            Assert.False(a.Equals(Make(1, 4, 1, 2, 3, 4)));
            Assert.False(a.Equals(null));
        }

        [Fact]
        public void SymmetryIsCheckedAndASymmetricMatrixMirrorsItsElements()
        {
            Assert.True(Make(2, 2, 1, 2, 2, 1).IsSymmetric);
            Assert.False(Make(2, 2, 1, 2, 3, 1).IsSymmetric);
            Assert.False(Make(2, 3, 1, 2, 3, 4, 5, 6).IsSymmetric);

            Matrix s = Matrix.CreateMatrix(MatrixType.Symmetric, 2, 2);
            s[0, 1] = 7;
            // Writing [0,1] of a Symmetric matrix also sets [1,0].
            Assert.Equal(7, s[1, 0]);
            Assert.Equal(MatrixType.Symmetric, (s + s).Type);
            // A sum of symmetric matrices stays Symmetric, while their product comes back as
            // General.
            Assert.Equal(MatrixType.General, (s * s).Type);
        }

        [Fact]
        public void DumpWritesOneLinePerRow()
        {
            string path = Path.Combine(Path.GetTempPath(), "154-dump.txt");
            Make(2, 2, 1, 2, 3, 4).Dump(path);
            // Rows end with "\n" and not with the platform's line ending.
            Assert.Equal("1 2\n3 4\n", File.ReadAllText(path));
        }
    }
}
