/*
 * Selects real or complex input for the FFT types and their provider.
 */
namespace Extreme.Mathematics.SignalProcessing
{
	public enum FftDomain
	{
		Real,
		Complex
	}
}
