using System.Collections;

internal class LookupTables {
	
	// Fields
	internal static Hashtable LookupTableOne;
  internal static Hashtable LookupTableTwo;
  internal static Hashtable LookupTableThree;
  internal static Hashtable LookupTableFour;
  internal static Hashtable LookupTableFive;
  internal static Hashtable LookupTableSix;
  internal static Hashtable LookupTableSeven;
  internal static Hashtable LookupTableEight;
  internal static Hashtable LookupTableNine;
  internal static Hashtable LookupTableTen;
  internal static Hashtable LookupTableEleven;
  internal static Hashtable LookupTableTwelve;
  internal static Hashtable LookupTableThirteen;
  internal static Hashtable LookupTableFourteen;
  internal static Hashtable LookupTableFifteen;
}
