namespace Extreme.Mathematics
{
	/// <summary>A vector of doubles.</summary>
	public class Vector
	{
		internal readonly double[] Data;

		internal Vector(double[] data)
		{
			Data = data;
		}

		/// <summary>A vector holding a copy of the values.</summary>
		public static Vector Create(double[] values)
		{
			return new GeneralVector((double[])values.Clone());
		}

		/// <summary>A vector of zeros.</summary>
		public static Vector Create(int length)
		{
			return new GeneralVector(new double[length]);
		}

		public double this[int index]
		{
			get { return Data[index]; }
			set { Data[index] = value; }
		}

		public double GetValue(int index)
		{
			return Data[index];
		}

		public double[] ToArray()
		{
			return (double[])Data.Clone();
		}
	}

	/// <summary>A dense vector.</summary>
	public sealed class GeneralVector : Vector
	{
		internal GeneralVector(double[] data) : base(data)
		{
		}
	}
}
