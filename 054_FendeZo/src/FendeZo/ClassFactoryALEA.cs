/*
 * Builds Alea objects and Aleas collections from a parent and a read-only flag; the virtual
 * methods let a subclass hand back other instances.
 */
using AlnoLix.Tools;
using System.ComponentModel;
using ServerLib40;

namespace FendeZo
{
internal class ClassFactoryALEA
{
			protected internal ClassFactoryALEA()
			{
			}

		  protected internal virtual Alea CreateAlea(DataCollectionBase Parent, bool ReadOnly)
		  {
				return new Alea(Parent,ReadOnly);
		  }

		  protected internal virtual Aleas CreateAleas(DataObjectBase Parent, bool ReadOnly)
		  {
				return new Aleas(Parent,ReadOnly);
		  }

}
}
