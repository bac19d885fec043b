/*
 * Flags choosing transpose, structure, stored triangle and unit diagonal for matrix operations.
 */
namespace Extreme.Mathematics
{
	public enum TransposeOperation
	{
		NoTranspose,
		Transpose
	}

	public enum MatrixStructure
	{
		General,
		Symmetric,
		Triangular
	}

	public enum MatrixTriangleMode
	{
		Upper,
		Lower
	}

	public enum MatrixDiagonalMode
	{
		NonUnit,
		Unit
	}
}
