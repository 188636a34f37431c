using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon
{
	/// <summary>
	/// A provider of Calculator components.
	/// </summary>
	public class ReferenceProviderList
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ReferenceProviderList"/> class.
		/// </summary>
		public ReferenceProviderList()
		{
		}

		/// <summary>
		/// Clears the exceptions.
		/// </summary>
		public void ClearExceptions()
		{
			_exceptions.Clear();
		}

		/// <summary>
		/// Adds an exception.
		/// </summary>
		/// <param name="e">The exception.</param>
		public void AddException(Exception e)
		{
			_exceptions.Add(e);
		}

		/// <summary>
		/// Removes the last x exceptions.
		/// </summary>
		/// <param name="count">The count.</param>
		public void RemoveException(int count)
		{
			// Drops the newest count entries; count must not exceed ExceptionCount or RemoveRange
			// throws.
			_exceptions.RemoveRange(_exceptions.Count - count, count);
		}

		/// <summary>
		/// Exposed the number of exceptions encountered.
		/// </summary>
		public int ExceptionCount
		{
			get
			{
				return _exceptions.Count;
			}
		}

		/// <summary>
		/// Gets the exception at the desired index.
		/// </summary>
		/// <param name="index">The index.</param>
		public Exception GetExceptionAt(int index)
		{
			return _exceptions[index];
		}

		#region filterable lists
		/// <summary>
		/// Initializes a new instance of the <see cref="ReferenceProviderList"/> class.
		/// </summary>
		/// <param name="provider">The provider.</param>
		public ReferenceProviderList(ReferenceProvider provider)
		{
			Add(provider);
		}

		/// <summary>
		/// Adds the specified provider.
		/// </summary>
		/// <param name="provider">The provider.</param>
		public void Add(ReferenceProvider provider)
		{
			_providers.Add(provider);
		}

		/// <summary>
		/// Resolves the date.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <param name="returnType">Type of the return.</param>
		/// <param name="wasHandled">if set to <c>true</c> [was handled].</param>
		public object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled)
		{
			// Providers are asked in the order they were added and the first one to set wasHandled
			// wins.
			foreach (ReferenceProvider provider in _providers)
			{
				object result = provider.ResolveDate(value, ref returnType, ref wasHandled);
				if (wasHandled)
					return result;
			}
			// When no provider handles the value, the input is returned unchanged and returnType
			// keeps whatever the providers left in it.
			wasHandled = false;
			return value;
		}

		/// <summary>
		/// Resolves the bool.
		/// </summary>
		/// <param name="value">if set to <c>true</c> [value].</param>
		/// <param name="returnType">Type of the return.</param>
		/// <param name="wasHandled">if set to <c>true</c> [was handled].</param>
		public object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled)
		{
			foreach (ReferenceProvider provider in _providers)
			{
				object result = provider.ResolveBool(value, ref returnType, ref wasHandled);
				if (wasHandled)
					return result;
			}
			wasHandled = false;
			return value;
		}

		/// <summary>
		/// Resolves the string.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <param name="returnType">Type of the return.</param>
		/// <param name="wasHandled">if set to <c>true</c> [was handled].</param>
		public object ResolveString(string value, ref Identities returnType, ref bool wasHandled)
		{
			foreach (ReferenceProvider provider in _providers)
			{
				object result = provider.ResolveString(value, ref returnType, ref wasHandled);
				if (wasHandled)
					return result;
			}
			wasHandled = false;
			return value;
		}

		/// <summary>
		/// Resolves the function.
		/// </summary>
		/// <param name="functionName">Name of the function.</param>
		/// <param name="parameters">The parameters.</param>
		/// <param name="wasResolved">if set to <c>true</c> [was resolved].</param>
		public Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
		{
			// A local flag is used so that a true value coming in through wasResolved is never
			// cleared; the caller's flag is only ever set to true.
			bool resolved = false;
			Calculatable result = null;
			for (int i = 0; i < _providers.Count; i++)
			{
				result = _providers[i].ResolveFunction(functionName, parameters, ref resolved, providers, sender);
				if (resolved)
				{
					wasResolved = true;
					return result;
				}
			}
			// Null together with an unchanged wasResolved means no provider knew the function.
			return null;
		}

		/// <summary>
		/// Resolves the reference.
		/// </summary>
		/// <param name="referenceCode">The reference code.</param>
		/// <param name="wasResolved">if set to <c>true</c> [was resolved].</param>
		public CalculationReference ResolveReference(string referenceCode, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
		{
			// Same first-match rule as ResolveFunction, but for reference codes.
			bool resolved = false;
			CalculationReference result = null;
			for (int i = 0; i < _providers.Count; i++)
			{
				result = _providers[i].ResolveReference(referenceCode, ref resolved, providers, sender);
				if (resolved)
				{
					wasResolved = true;
					return result;
				}
			}
			return null;
		}
		#endregion

		/// <summary>
		/// Gets or sets a value indicating whether [use excel style neg powers].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [use excel style neg powers]; otherwise, <c>false</c>.
		/// </value>
		public bool UseExcelStyleNegPowers
		{
			get
			{
				return _useExcelStyleNegPowers;
			}
			set
			{
				_useExcelStyleNegPowers = value;
			}
		}

		/// <summary>
		/// Providers and collected errors belong to this list, and every calculation built with the
		/// list shares them.
		/// </summary>
		private List<ReferenceProvider> _providers = new List<ReferenceProvider>();
		private List<Exception> _exceptions = new List<Exception>();
		private bool _useExcelStyleNegPowers;
	}
}
