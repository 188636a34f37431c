// Test-project shim: NUnit 2's [ExpectedException(typeof(X))] for NUnit 3, as a method wrapper.
// The test passes when the test method throws exactly X (as NUnit 2 required), else it fails.
using System;
using NUnit.Framework.Interfaces;
using NUnit.Framework.Internal;
using NUnit.Framework.Internal.Commands;

namespace NUnit.Framework
{
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
	public class ExpectedExceptionAttribute : NUnitAttribute, IWrapTestMethod
	{
		/// <summary>
		/// The one exception type that the wrapped test must throw.
		/// </summary>
		private readonly Type _expectedExceptionType;

		public ExpectedExceptionAttribute(Type exceptionType)
		{
			_expectedExceptionType = exceptionType;
		}

		/// <summary>
		/// NUnit runs the returned command in place of the test method's own command, so Execute
		/// below sees whatever the method throws.
		/// </summary>
		public TestCommand Wrap(TestCommand command)
		{
			return new ExpectedExceptionCommand(command, _expectedExceptionType);
		}

		private class ExpectedExceptionCommand : DelegatingTestCommand
		{
			private readonly Type _expectedType;

			public ExpectedExceptionCommand(TestCommand innerCommand, Type expectedType) : base(innerCommand)
			{
				_expectedType = expectedType;
			}

			public override TestResult Execute(TestExecutionContext context)
			{
				Exception caught = null;
				try
				{
					innerCommand.Execute(context);
				}
				catch (Exception ex)
				{
					// An exception wrapped in NUnitException is unwrapped, so the test's own
					// exception is the one that is compared.
					caught = ex is NUnitException && ex.InnerException != null ? ex.InnerException : ex;
				}

				// Types must match exactly: expecting ArgumentException while
				// ArgumentNullException is thrown counts as a failure, even though the latter
				// derives from the former.
				if (caught != null && caught.GetType() == _expectedType)
					context.CurrentResult.SetResult(ResultState.Success);
				else if (caught != null)
					context.CurrentResult.SetResult(ResultState.Failure,
						"Expected " + _expectedType.Name + " but got " + caught.GetType().Name + ": " + caught.Message,
						caught.StackTrace);
				else
					context.CurrentResult.SetResult(ResultState.Failure,
						"Expected " + _expectedType.Name + " but no exception was thrown");
				return context.CurrentResult;
			}
		}
	}
}
