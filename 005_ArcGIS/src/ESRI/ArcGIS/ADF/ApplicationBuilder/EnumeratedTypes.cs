/*
 * Enumerations for a markup parser: content-model occurrence and group connectors, attribute
 * defaults and types, declared content and literal kinds, named after SGML DTD keywords, plus the
 * parser's scanning states from Initial to Eof and a page-directive state.
 */
namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
	internal enum Occurrence
	{
		Required,
		Optional,
		ZeroOrMore,
		OneOrMore
	}

	internal enum AttributePresence
	{
		DEFAULT,
		FIXED,
		REQUIRED,
		IMPLIED
	}

	internal enum DeclaredContent
	{
		Default,
		CDATA,
		RCDATA,
		EMPTY
	}

	internal enum AttributeType
	{
		DEFAULT,
		CDATA,
		ENTITY,
		ENTITIES,
		ID,
		IDREF,
		IDREFS,
		NAME,
		NAMES,
		NMTOKEN,
		NMTOKENS,
		NUMBER,
		NUMBERS,
		NUTOKEN,
		NUTOKENS,
		NOTATION,
		ENUMERATION
	}

	internal enum GroupType
	{
		None,
		And,
		Or,
		Sequence
	}

	internal enum State
	{
		Initial,

		Markup,
		EndTag,
		Attr,
		AttrValue,
		Text,
		PartialTag,
		AutoClose,
		CData,
		PartialText,
		PseudoStartTag,
		Eof,
		PageDirective
	}


	internal enum LiteralType
	{
		CDATA,
		SDATA,
		PI,
	}
}
