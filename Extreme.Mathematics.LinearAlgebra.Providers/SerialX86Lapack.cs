/*
 * Sealed real LAPACK type; all behavior is inherited from Lapack.
 */
namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86Lapack : Lapack
	{
		public SerialX86Lapack()
		{
		}
	}
}
