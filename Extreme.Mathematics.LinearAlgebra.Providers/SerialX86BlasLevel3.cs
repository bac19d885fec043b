/*
 * Sealed real level-3 BLAS type; all behavior is inherited from BlasLevel3.
 */
namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86BlasLevel3 : BlasLevel3
	{
		public SerialX86BlasLevel3()
		{
		}
	}
}
