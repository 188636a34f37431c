using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace Torvodex.Reporting.Panes.Tests
{
	/// <summary>
	/// The objects a host hands to the panes (its context, connection and repository objects): each
	/// answers its properties from the values given, "Items" as its elements, methods through
	/// delegates of their name, and keeps the handlers added to its events.
	/// </summary>
	internal sealed class RepositoryObject : RealProxy, IRemotingTypeInfo
	{
		private readonly Type[] types;
		private readonly Dictionary<string, object> values;

		private RepositoryObject(Type[] types, Dictionary<string, object> values)
			: base(types[0])
		{
			this.types = types;
			this.values = values;
		}

		public static T Create<T>(Dictionary<string, object> values, params Type[] more)
		{
			List<Type> types = new List<Type> { typeof(T) };
			types.AddRange(more);
			return (T)new RepositoryObject(types.ToArray(), values).GetTransparentProxy();
		}

		/// <summary>Raises an event of the object to the handlers added to it.</summary>
		public static void Raise(object repositoryObject, string eventName, params object[] args)
		{
			RepositoryObject proxy = (RepositoryObject)RemotingServices.GetRealProxy(repositoryObject);
			object handlers;
			if (proxy.values.TryGetValue(eventName, out handlers) && handlers != null)
				((Delegate)handlers).DynamicInvoke(args);
		}

		public string TypeName
		{
			get { return types[0].FullName; }
			set { }
		}

		public bool CanCastTo(Type fromType, object o)
		{
			return Array.Exists(types, t => fromType.IsAssignableFrom(t));
		}

		public override IMessage Invoke(IMessage msg)
		{
			IMethodCallMessage call = (IMethodCallMessage)msg;
			string name = call.MethodName;
			object result = null;
			object value;
			if (name == "GetEnumerator")
				result = ((IEnumerable)values["Items"]).GetEnumerator();
			else if (name == "get_Count" && values.TryGetValue("Items", out value))
				result = ((ICollection)value).Count;
			else if (name.StartsWith("add_"))
			{
				values.TryGetValue(name.Substring(4), out value);
				values[name.Substring(4)] = Delegate.Combine((Delegate)value, (Delegate)call.Args[0]);
			}
			else if (name.StartsWith("remove_"))
			{
				values.TryGetValue(name.Substring(7), out value);
				values[name.Substring(7)] = Delegate.Remove((Delegate)value, (Delegate)call.Args[0]);
			}
			else if (name.StartsWith("get_"))
				values.TryGetValue(name.Substring(4), out result);
			else if (values.TryGetValue(name, out value))
				result = ((Delegate)value).DynamicInvoke(call.Args);
			Type returnType = ((System.Reflection.MethodInfo)call.MethodBase).ReturnType;
			if (result == null && returnType.IsValueType && returnType != typeof(void))
				result = Activator.CreateInstance(returnType);
			return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
		}
	}
}
