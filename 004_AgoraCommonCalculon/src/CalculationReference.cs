using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon
{
	/// <summary>
	/// A component that refers to static or dynamic properties.
	/// </summary>
	public abstract class CalculationReference : CalculationBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="CalculationReference"/> class.
		/// </summary>
		public CalculationReference()
			:base(1, null)
		{
		}

		/// <summary>
		/// Displays this instance.
		/// </summary>
		public abstract override string Display();

		/// <summary>
		/// Gets the type of the error.
		/// </summary>
		/// <value>The type of the error.</value>
		public virtual ErrorType ErrorType
		{
			// None by default; subclasses that can fail to resolve override this.
			get
			{
				return ErrorType.None;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is empty.
		/// </summary>
		/// <value><c>true</c> if this instance is empty; otherwise, <c>false</c>.</value>
		public virtual bool IsEmpty
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether [ignore hidden values].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [ignore hidden values]; otherwise, <c>false</c>.
		/// </value>
		public abstract override bool IgnoreHiddenValues
		{
			get;
			set;
		}
	}
}
