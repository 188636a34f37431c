using System;
using System.Collections;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// Container for holding a structured list of exception info for components in an application.
	/// </summary>
	[Serializable]
	[XmlRoot("exceptions") , XmlInclude(typeof(Component))]
	public class ApplicationExceptions
	{
		// Source data contained in list
		private ArrayList _components = new ArrayList();
		
		private bool _exceptionInfoIdResolved = false;
		
		/// <summary>
		/// Default constructor.
		/// </summary>
		public ApplicationExceptions()
		{
		}
		
		/// <summary>
		/// The components for this set.
		/// </summary>
		[XmlElement("component")]
		public ArrayList Components
		{
			get { 
					_components.Sort(new ComponentComparer());	//ensures we always list in order of component id
					return _components; 
				}
			set { _components = value; }
		}
		
		/// <summary>
		/// A convenience method for getting all Exception Info objects contained in this set of properties
		/// </summary>
		[XmlIgnore]
		public ExceptionInfo[] AllExceptions
		{
			get{
				ArrayList al = new ArrayList();
				foreach (Component component in _components)
				{
					al.AddRange(component.Exceptions);
				}
				return (ExceptionInfo[])(al.ToArray(typeof(ExceptionInfo)));
			}
		}
		
		/// <summary>
		/// Check if a component exists.
		/// </summary>
		/// <param name="componentId">The component Id.</param>
		public bool ContainsComponent(String componentId)
		{
			bool ret = false;
			foreach (Component component in _components)
			{
				if (component.Id.Equals(componentId))
				{
					ret = true;
					break;
				}
			} 
			return ret;
		}
		
		/// <summary>
		/// Retrieve a component by id.
		/// </summary>
		/// <param name="componentId">The component Id.</param>
		public Component GetComponent(String componentId)
		{
			Component ret = null;
			foreach (Component component in _components)
			{
				if (component.Id.Equals(componentId))
				{
					ret = component;
					break;
				}
			} 
			return ret;
		}
		
		/// <summary>
		/// Add a component.
		/// </summary>
		/// <param name="componentId">The component Id.</param>
		/// <param name="name">The component name.</param> 
		public Component CreateComponent(String componentId, String name)
		{
			Component newComponent = new Component(componentId, name);
			_components.Add(newComponent);
			return newComponent;
		}
		
		/// <summary>
		/// Sets the Id property of all the ExceptionInfo records to exception:{ComponentId}.{ExceptionName}
		/// </summary>
		public void ResolveComponentExceptionInfoIds()
		{
			if (!_exceptionInfoIdResolved)
			{
				foreach (Component component in _components)
				{	
					component.ResolveExceptionIds();
				}
				_exceptionInfoIdResolved = true;
			}
		}

		/// <summary>
		/// Converts a context name to a component name.
		/// 
		/// Paths will be converted to fully qualified names.
		/// 
		/// </summary>
		/// <param name="context">The context to convert.</param>
		/// <returns>A component name.</returns>		
		public static String ConvertContextToComponentName(String context)
		{
		/* Two cases to handle: 
		 * Dir1/Dir2/foo.cs 
		 * and 
		 * Dir1\Dir2\foo.cs
		 * 
		 * and covert them to 
		 * 
		 * Dir1.Dir2.foo.cs
		 * 
		 * */
			if (context.IndexOf('/') > 0)
			{
				context = context.Replace('/', '.');
			}
			else if (context.IndexOf('\\') > 0)
			{
				context = context.Replace('\\', '.');
			}
			
			return context;
			
		}
		
	}
}
