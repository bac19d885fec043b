namespace Extreme.Mathematics
{
	/// <summary>How an iterative algorithm ended.</summary>
	public enum AlgorithmStatus
	{
		NoResult = 0,
		Converged = -1,
		IterationLimitExceeded = 1,
		EvaluationLimitExceeded = 2
	}
}
