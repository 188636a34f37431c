using System.Collections.Generic;

namespace Agora.Common.Calculon
{
	/// <summary>
	/// Base for calculation nodes. It holds the operand list, the declared return type and the
	/// providers that collect parse errors.
	/// </summary>
	public abstract class CalculationBase : Calculatable
	{
		private List<Calculatable> _parameters = new List<Calculatable>();
		/// <summary>
		/// A value of -1 means no limit. A maximum of 0 or more is enforced by the string
		/// constructor and by the Parameters setter.
		/// </summary>
		private int _maxParameters = -1;
		private int _minParameters = -1;
		/// <summary>
		/// Stays Unknown unless a constructor supplies a return type.
		/// </summary>
		private Identities _returnType = Identities.Unknown;
		private ReferenceProviderList _providers;

		public abstract string Display();

		/// <summary>
		/// This function returns the calculated value as an object.
		/// </summary>
		public abstract object ToValue();

		/// <summary>
		/// A function constructor
		/// </summary>
		/// <param name="maxParameters">Maximum parameters for the function</param>		
		public CalculationBase(int maxParameters, ReferenceProviderList providers)
		{
			_maxParameters = maxParameters;
			_providers = providers;
		}

		public CalculationBase(int maxParameters, Identities returnType, ReferenceProviderList providers)
		{
			_maxParameters = maxParameters;
			_returnType = returnType;
			_providers = providers;
		}

		/// <summary>
		/// Parses the parameter text, checks the count against both bounds, and resolves each field
		/// into a child calculation.
		/// </summary>
		public CalculationBase(int maxParameters, int minParameters, string parameters, Identities returnType, ReferenceProviderList providers)
		{
			_maxParameters = maxParameters;
			_minParameters = minParameters;
			_returnType = returnType;
			_providers = providers;

			List<string> fields = FunctionBase.ResolveFunctionParameters(parameters);
			// Each bound is enforced only when 0 or more. For example, with minimum 1 and maximum
			// 2, three fields throw.
			if (minParameters >= 0 && fields.Count < minParameters)
				throw new System.Exception("Invalid Parameter Count");
			if (maxParameters >= 0 && fields.Count > maxParameters)
				throw new System.Exception("Invalid Parameter Count");

			// Children are resolved in text order, with this node passed in, so Parameters[i]
			// matches the i-th field.
			for (int i = 0; i < fields.Count; i++)
				_parameters.Add(Factory.ResolveCalculation(fields[i], providers, this));

			// This runs last so overrides can inspect every resolved parameter's ReturnType.
			ParametersSet();
		}

		protected ReferenceProviderList Providers
		{
			get { return _providers; }
		}
		/// <summary>
		/// This function returns the calculated value as a decimal, which is used to solve number's. The return type property must be set to number to use this.
		/// </summary>
		public virtual decimal ToNumberValue()
		{
			throw new System.Exception("Invalid Return Type.");
		}

		/// <summary>
		/// This function returns the calculated value as a boolean; by default a non-zero number is true.
		/// </summary>
		public virtual bool ToBooleanValue()
		{
			// A number result of zero gives false; any other value gives true. Nodes without a
			// number value throw from ToNumberValue.
			return this.ToNumberValue() != 0;
		}

		/// <summary>
		/// toDateTimeValue This function returns the calculated value as a DateTime, which is used to solve date's. The return type property must be set to date to use this.
		/// </summary>
		public virtual System.DateTime ToDateTimeValue()
		{
			throw new System.Exception("Invalid Return Type.");
		}

		/// <summary>
		/// toStringValue This function returns the calculated value as a string, which is used to solve string's. The return type property must be set to string to use this.
		/// </summary>
		public virtual string ToStringValue()
		{
			// Falls back to ToValue, so it fails whenever ToValue fails.
			return ToValue().ToString();
		}

		/// <summary>
		/// Hook run after parameters are assigned. Overrides record or throw type errors for the
		/// operands.
		/// </summary>
		protected virtual void ParametersSet()
		{ }
		/// <summary>
		/// Function's formatted parameters
		/// </summary>
		public List<Calculatable> Parameters
		{
			get
			{
				return _parameters;
			}
			set
			{
				_parameters = value;
				// When a maximum is set, the count must equal it exactly; a binary node needs
				// exactly 2. The minimum is not consulted here.
				if (_maxParameters >= 0 && _maxParameters != _parameters.Count)
					throw new System.Exception("Invalid Parameter Count");

				// The list is already stored when validation runs, so a failing override leaves
				// the new list in place.
				ParametersSet();
			}
		}
		/// <summary>
		/// The calculations return type
		/// </summary>
		public virtual Identities ReturnType
		{
			get
			{
				return _returnType;
			}
		}

		/// <summary>
		/// Is the calculation is a collection
		/// </summary>
		public virtual bool IsCollection
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Holds the calcualtions parameters when it's a collection calculation
		/// </summary>
		public virtual Calculatable[] Collection
		{
			get
			{
				return null;
			}
		}

		public virtual bool IsNumberValue
		{
			get
			{
				return ReturnType == Identities.Number;
			}
		}
		#region Parameter Description
		public int ParameterDescriptionCount
		{
			get
			{
				return 0;
			}
		}
		public string GetParameterDescriptionAt(int index)
		{
			return "This shouldnt fire!";
		}
		#endregion

		/// <summary>
		/// Is the calculation is volatile
		/// </summary>
		public virtual bool IsVolatile
		{
			get
			{
				// A node is volatile as soon as any direct parameter is.
				for (int i = 0; i < _parameters.Count; i++)
				{
					if (_parameters[i].IsVolatile)
						return true;
				}
				return false;
			}
		}

		/// <summary>
		/// Is the calculation is an aggregate calculation
		/// </summary>
		public virtual bool IsAggregator
		{
			get
			{
				return false;
			}
		}

		public virtual IEnumeratorCalculon<Calculatable> GetEnumerator()
		{
			throw new System.Exception("The method or operation is not implemented.");
		}

		public virtual int GetEnumeratorSize
		{
			get { return 0; }
		}


		/// <summary>
		/// Is the calculation is a reference
		/// </summary>
		public virtual bool IsReference
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Is the calculation is an identity
		/// </summary>
		public bool IsIdentity
		{
			get
			{
				return false;
			}
		}

		public virtual bool IgnoreHiddenValues
		{
			get
			{

				return false;
			}
			set
			{

			}
		}
	}
}
