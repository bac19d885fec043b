/*
 * Sealed complex LAPACK type; all behavior is inherited from ComplexLapack.
 */
namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86ComplexLapack : ComplexLapack
	{
		public SerialX86ComplexLapack()
		{
		}
	}
}
