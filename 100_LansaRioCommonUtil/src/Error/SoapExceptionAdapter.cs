/*
 * Flattens the detail of a SoapException into an array of EvolutionSOAPDetail, in document order.
 * Each entry comes from an exception or soap-exception element under the first evolution node. A
 * soap-exception element's own detail child is searched the same way, recursively.
 */
using System;
using System.Collections;
using System.Web.Services.Protocols;
using System.Xml;

namespace LansaRio.Common.Util.Error
{
	public class SoapExceptionAdapter
	{
		/// <summary>
		/// Only static members are used, so no instance is ever made.
		/// </summary>
		private SoapExceptionAdapter()
		{
		}

		public static EvolutionSOAPDetail[] AdaptSoapException(SoapException ex)
		{
			ArrayList elts = new ArrayList();
			// A null Detail gives an empty array, because AddDetailElement skips null nodes.
			XmlNode detailNode = ex.Detail;
			AddDetailElement(elts, detailNode);
			return (EvolutionSOAPDetail[]) elts.ToArray(typeof(EvolutionSOAPDetail));
		}

		private static void AddDetailElement(ArrayList elems, XmlNode detailNode)
		{
			if (detailNode != null)
			{
				// Children are matched by namespace URI and local name, so any prefix on the
				// evolution node is accepted.
				string path = string.Format("./*[namespace-uri(.)='{0}' and local-name(.)='{1}']", SOAPAdapter.NAMESPACE_EVOLUTION_FAULT_DETAILS, SOAPAdapter.NODE_EVOLUTION);
				XmlNodeList nodeList = detailNode.SelectNodes(path);
				if (nodeList.Count > 0)
				{
					// Only the first matching evolution node is read.
					XmlNode evo = nodeList.Item(0);
					path = string.Format("./*[local-name(.)='{0}' or local-name(.)='{1}']", SOAPAdapter.NODE_EXCEPTION, SOAPAdapter.NODE_SOAP_EXCEPTION);
					XmlNodeList exceptionNodes = evo.SelectNodes(path);
					if (exceptionNodes.Count > 0)
					{
						foreach (XmlNode node in exceptionNodes)
						{
							XmlElement elem = node as XmlElement;
							if (elem != null)
							{
								// Name includes any prefix, so only an unprefixed soap-exception
								// element takes this branch and is searched further.
								if (elem.Name.Equals(SOAPAdapter.NODE_SOAP_EXCEPTION))
								{
									EvolutionSOAPDetail detail = new EvolutionSOAPDetail(elem);
									elems.Add(detail);
									// The nested detail is processed recursively, so its entries
									// follow this element's entry in the list.
									XmlNode inner = elem.SelectSingleNode("./detail");
									if (inner != null)
									{
										AddDetailElement(elems, inner);
									}
								}
								else
								{
									EvolutionSOAPDetail detail = new EvolutionSOAPDetail(elem);
									elems.Add(detail);
								}
							}
						}
					}
				}
			}
		}
	}

}
