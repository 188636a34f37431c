using System;
using System.Collections.Generic;
using System.Text;
using Agora.Common.Base;

namespace Agora.Common.Calculon
{
	/// <summary>
	/// Functions take a number of inputs and return a generated result.
	/// </summary>
	public abstract class FunctionBase : Calculatable
	{
		/// <summary>
		/// Using in a function formula as a parameter divider.
		/// </summary>
		public const char ParameterDelimiter = ',';

		/// <summary>
		/// Used in a function formula to indicate the start of a function.
		/// </summary>
		public const char FunctionOpenBracket = '(';

		/// <summary>
		/// Used in a function formula to indicate the end of a function.
		/// </summary>
		public const char FunctionCloseBracket = ')';

		/// <summary>
		/// Resolves the function parameters.
		/// </summary>
		/// <param name="inparameters">The inparameters.</param>
		public static List<string> ResolveFunctionParameters(string inparameters)
		{
			// Splits on commas at bracket depth zero that lie outside string literals, as tracked
			// by StringChanger. "a,F(b,c)" gives "a" and "F(b,c)".
			List<string> result = new List<string>();

			// Trimming first keeps lastindex and sc.Index in the same coordinates as the
			// substrings taken.
			string parameters = inparameters.Trim();

			StringChanger sc = new StringChanger(parameters);
			int br = 0;
			int lastindex = 0;

			while (sc.MoveNext())
			{
				if (sc.InString == false)
				{
					switch (sc.CurrentChar)
					{
						case FunctionOpenBracket:
							br++;
							break;
						case FunctionCloseBracket:
							br--;
							break;
						case ParameterDelimiter:
							// Commas inside nested brackets belong to an inner call and do not
							// split.
							if (br == 0)
							{
								// Parts are not trimmed and may be empty: "a,,b" gives "a", "" and
								// "b".
								result.Add(parameters.Substring(lastindex, sc.Index - lastindex));
								lastindex = sc.Index + 1;
							}
							break;
					}
				}
			}

			// A trailing comma adds no empty last part, and a blank input gives an empty list.
			if (parameters.Length - lastindex > 0)
			{
				result.Add(parameters.Substring(lastindex, parameters.Length - lastindex));
			}

			return result;
		}

		/// <summary>
		/// Resolves the parameters.
		/// </summary>
		/// <param name="parameters">The parameters.</param>
		/// <param name="providers">The providers.</param>
		protected void ResolveParameters(string parameters, ReferenceProviderList providers)
		{
			List<string> paramlist = ResolveFunctionParameters(parameters);
			for (int i = 0; i < paramlist.Count; i++)
			{
				// Arguments are resolved left to right and appended, so calling this twice
				// duplicates the parameters.
				Parameters.Add(Factory.ResolveCalculation(paramlist[i], providers, this));
			}
		}

		/// <summary>
		/// Displays the function.
		/// </summary>
		/// <param name="functionName">Name of the function.</param>
		protected string DisplayFunction(string functionName)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(functionName + FunctionOpenBracket);
			for (int i = 0; i < Parameters.Count; i++)
			{
				sb.Append(Parameters[i].Display());
				// Arguments are joined with a bare comma and no space, so the output can differ
				// from the text that was parsed.
				if (i < Parameters.Count - 1) sb.Append(ParameterDelimiter);
			}
			sb.Append(FunctionCloseBracket);
			return sb.ToString();
		}

		#region IFunction Members
		/// <summary>
		/// Displays this instance.
		/// </summary>
		public abstract string Display();

		/// <summary>
		/// Converts the value to.
		/// </summary>
		public abstract object ToValue();

		/// <summary>
		/// Converts to number value.
		/// </summary>
		public virtual decimal ToNumberValue()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Converts to Boolean value.
		/// </summary>
		public virtual bool ToBooleanValue()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Converts to Date value.
		/// </summary>
		public virtual DateTime ToDateTimeValue()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Converts to String value.
		/// </summary>
		public virtual string ToStringValue()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Gets the type of the Return.
		/// </summary>
		public abstract Identities ReturnType { get;}

		/// <summary>
		/// A collection of Calculatable items.
		/// </summary>
		public virtual bool IsCollection
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// The collection of calculatable objects.
		/// </summary>
		public Calculatable[] Collection
		{
			get
			{
				throw new Exception("The method or operation is not implemented.");
			}
		}

		/// <summary>
		/// The collection of parameters.
		/// </summary>
		/// <value>The parameters.</value>
		public virtual List<Calculatable> Parameters
		{
			get
			{
				return _parameters;
			}
			set
			{
				_parameters = value;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is number value.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is number value; otherwise, <c>false</c>.
		/// </value>
		public virtual bool IsNumberValue
		{
			get
			{
				return ReturnType == Identities.Number;
			}
		}

		/// <summary>
		/// Gets the number of argument descriptions.
		/// </summary>
		/// <value>The number of arg descriptions.</value>
		public virtual int ParameterDescriptionCount
		{
			get
			{
				return 1;
			}
		}

		/// <summary>
		/// Gets the description of the desired parameter.
		/// </summary>
		/// <param name="index">The index.</param>
		public virtual string GetParameterDescriptionAt(int index)
		{
			return "";
		}

		/// <summary>
		/// Gets the description of the function.
		/// </summary>
		/// <param name="index">The index.</param>
		public virtual string GetFunctionDescriptionAt(int index)
		{
			return "";
		}

		/// <summary>
		/// Gets a value indicating whether this instance is volatile.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is volatile; otherwise, <c>false</c>.
		/// </value>
		public virtual bool IsVolatile
		{
			get
			{
				// A function with no arguments counts as volatile, since nothing it depends on can
				// be tracked.
				return Parameters.Count == 0;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is aggregator.
		/// </summary>
		/// <value><c>true</c> if this instance is aggregator; otherwise, <c>false</c>.</value>
		public virtual bool IsAggregator
		{
			get
			{
				return false;
			}
		}

		private List<Calculatable> _parameters = new List<Calculatable>();

		/// <summary>
		/// Gets the enumerator.
		/// </summary>
		public virtual IEnumeratorCalculon<Calculatable> GetEnumerator()
		{
			throw new Exception("The method or operation is not implemented.");
		}

		/// <summary>
		/// Gets a value indicating whether this instance is reference.
		/// </summary>
		/// <value><c>true</c> if this instance is reference; otherwise, <c>false</c>.</value>
		public bool IsReference
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is identity.
		/// </summary>
		/// <value><c>true</c> if this instance is identity; otherwise, <c>false</c>.</value>
		public bool IsIdentity
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets the size.
		/// </summary>
		/// <value>The size.</value>
		public int GetEnumeratorSize
		{
			get
			{
				throw new Exception("The method or operation is not implemented.");
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether [ignore hidden values].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [ignore hidden values]; otherwise, <c>false</c>.
		/// </value>
		public bool IgnoreHiddenValues
		{
			get
			{
				return false;
			}
			set
			{
			}
		}
		#endregion
	}
}
