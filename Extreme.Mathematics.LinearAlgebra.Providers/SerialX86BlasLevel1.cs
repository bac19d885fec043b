/*
 * Sealed real level-1 BLAS type; all behavior is inherited from BlasLevel1.
 */
using Extreme.Mathematics;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86BlasLevel1 : BlasLevel1
	{
		public SerialX86BlasLevel1()
		{
		}
	}
}
