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

namespace Extreme.Mathematics.Algorithms
{
	/// <summary>The same status under the name some callers use.</summary>
	public static class IterativeAlgorithmStatus
	{
		public const AlgorithmStatus Converged = AlgorithmStatus.Converged;
	}
}
