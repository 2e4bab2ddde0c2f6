/*
 * Keeps a list of symbols built from XML nodes in which names stay unique. The hiding Add drops
 * any symbol whose name is already present, and every constructor and bulk method here goes
 * through it, so the first symbol with a given name wins.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace DrabeVex
{
	internal class TPYSymbolList : List<TPYSymbol>
	{
		public TPYSymbolList ()
		{
		}



		public TPYSymbolList (XmlNodeList xmlSymbolList) : this ()
		{
			foreach (XmlNode xmlSymbolNode in xmlSymbolList) {
				Add (new TPYSymbol (xmlSymbolNode));
			}
		}



		public TPYSymbolList (TPYSymbolList symbolList) : this ()
		{
			foreach (TPYSymbol symbol in symbolList) {
				// Each copy is a new TPYSymbol built from the source symbol's XML node, so the two
				// lists share no symbol objects.
				Add (new TPYSymbol (symbol.XmlNode));
			}
		}



		/// <summary>
		/// The scan is linear, so adding n symbols costs O(n²) comparisons. Because new hides
		/// rather than overrides, a call through a List&lt;TPYSymbol&gt; reference skips this
		/// check.
		/// </summary>
		public new void Add (TPYSymbol symbol)
		{
			foreach (TPYSymbol tSymbol in this) {
				if (tSymbol.Name.Equals (symbol.Name)) {
					return;
				}
			}
			base.Add (symbol);
		}



		public void AddRange (TPYSymbolList newList)
		{
			foreach (TPYSymbol symbol in newList) {
				this.Add (symbol);
			}
		}



		public void AddXmlNodeList (XmlNodeList xmlNodeList)
		{
			foreach (XmlNode newNode in xmlNodeList) {
				Add (new TPYSymbol (newNode));
			}
		}
	}
}
