/*
 * Sealed real level-2 BLAS type; all behavior is inherited from BlasLevel2.
 */
using Extreme.Mathematics;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86BlasLevel2 : BlasLevel2
	{
		public SerialX86BlasLevel2()
		{
		}
	}
}
