/*
 * Converts enum values to their Description text and finds a ListType back from such text.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryObject;
// ReSharper disable once CheckNamespace
namespace WelnoVex.AirportDesignEditor
{
	public static class ExtensionMethods
	{
		public static string GetDescription(this Enum value)
		{
			// Reads the member's first DescriptionAttribute through its field name; the result is
			// an empty string when the member has none.
			var fi = value.GetType().GetField(value.ToString());
			var attributes = (DescriptionAttribute[])fi.GetCustomAttributes(typeof(DescriptionAttribute), true);
			return attributes.Length > 0 ? attributes[0].Description : string.Empty;
		}

		public static ListType GetListType(this string value)
		{
		    // Matches without regard to case against each description in Enum.GetValues order; the
		    // first match wins, and any text with no match gives SceneryBase.
		    foreach (ListType listType in Enum.GetValues(typeof(ListType)))
				if (listType.GetDescription().ToLower() == value.ToLower())
					return listType;
			return ListType.SceneryBase;
		}

	}
}
