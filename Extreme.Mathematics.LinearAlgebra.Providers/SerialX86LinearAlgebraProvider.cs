/*
 * Bundles the serial x86 real and complex BLAS, LAPACK and sparse BLAS components into one
 * LinearAlgebraProvider. The constructor creates each component once, and each overridden property
 * returns the stored field. Repeated reads therefore give the same object for as long as the
 * provider exists. The complex sparse BLAS slot is set to null instead of to an instance.
 */
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra.Providers
{
	public sealed class SerialX86LinearAlgebraProvider : LinearAlgebraProvider
	{
		/// <summary>
		/// Real-valued components are assigned only in the constructor and never reassigned in this
		/// class.
		/// </summary>
		private BlasLevel1 blasLevel1;
		private BlasLevel2 blasLevel2;
		private BlasLevel3 blasLevel3;
		private Lapack lapack;
		private SparseBlas sparseBlas;

		/// <summary>
		/// Complex-valued components are also assigned only in the constructor.
		/// </summary>
		private ComplexBlasLevel1 complexBlasLevel1;
		private ComplexBlasLevel2 complexBlasLevel2;
		private ComplexBlasLevel3 complexBlasLevel3;
		private ComplexLapack complexLapack;
		private ComplexSparseBlas complexSparseBlas;

		/// <summary>
		/// Each provider gets its own set of component instances, so two providers share no
		/// component objects.
		/// </summary>
		public SerialX86LinearAlgebraProvider()
		{
			blasLevel1 = new SerialX86BlasLevel1();
			blasLevel2 = new SerialX86BlasLevel2();
			blasLevel3 = new SerialX86BlasLevel3();
			lapack = new SerialX86Lapack();
			sparseBlas = new SerialX86SparseBlas();

			complexBlasLevel1 = new SerialX86ComplexBlasLevel1();
			complexBlasLevel2 = new SerialX86ComplexBlasLevel2();
			complexBlasLevel3 = new SerialX86ComplexBlasLevel3();
			complexLapack = new SerialX86ComplexLapack();
			// Left null, so the ComplexSparseBlas property returns null for this provider.
			complexSparseBlas = null;
		}

		public override BlasLevel1 BlasLevel1
		{
			get { return blasLevel1; }
		}

		public override BlasLevel2 BlasLevel2
		{
			get { return blasLevel2; }
		}

		public override BlasLevel3 BlasLevel3
		{
			get { return blasLevel3; }
		}

		public override Lapack Lapack
		{
			get { return lapack; }
		}

		public override SparseBlas SparseBlas
		{
			get { return sparseBlas; }
		}

		public override ComplexBlasLevel1 ComplexBlasLevel1
		{
			get { return complexBlasLevel1; }
		}

		public override ComplexBlasLevel2 ComplexBlasLevel2
		{
			get { return complexBlasLevel2; }
		}

		public override ComplexBlasLevel3 ComplexBlasLevel3
		{
			get { return complexBlasLevel3; }
		}

		public override ComplexLapack ComplexLapack
		{
			get { return complexLapack; }
		}

		public override ComplexSparseBlas ComplexSparseBlas
		{
			get { return complexSparseBlas; }
		}
	}
}
