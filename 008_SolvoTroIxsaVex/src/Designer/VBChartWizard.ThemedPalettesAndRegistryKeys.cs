/*
 * Fills a palette list with one of eight fixed twelve-color sets, one private method per set, and
 * holds two static registry key paths for the chart wizard. Each Set…Colors method only appends
 * opaque colors to paletteColorList through Add, in a fixed order, and never clears the list, so
 * the caller decides whether the list starts empty. Running two of them in a row leaves
 * twenty-four entries, the second set after the first. The registry strings are built once from a
 * shared product prefix when the class's static fields are initialized.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Designer {
	public partial class VBChartWizard : WizardBaseChartDesigner
	{
    /// <summary>
    /// Appends twelve mostly saturated colors; on an empty list entry 0 is (255, 0, 0) and entry 11
    /// is (153, 153, 255). The System.Byte casts are widened back to int for the three-argument
    /// Color.FromArgb, which takes red, green and blue and sets alpha to 255, so every color added
    /// here is fully opaque.
    /// </summary>
    private void SetNeonColors() {
      // Argument order is red, green, blue, and swapping two of them changes the color with no
      // error. Each value is a constant cast to byte, so a literal above 255 would fail to compile
      // rather than wrap.
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(0)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(153)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(255)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(0)), ((System.Byte)(255))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(0)), ((System.Byte)(255))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(0)), ((System.Byte)(255))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(0)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(255)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(255)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(153)), ((System.Byte)(255))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(153)), ((System.Byte)(255))));
    }
    /// <summary>
    /// Appends twelve colors from (255, 102, 0) to the gray (102, 102, 102). On a list that already
    /// holds one set, these land at indexes 12 through 23 rather than replacing the earlier
    /// entries, because nothing here removes anything.
    /// </summary>
    private void SetSolvoTroColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(102)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(102)), ((System.Byte)(157)), ((System.Byte)(38))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(204)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(153)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(38)), ((System.Byte)(71))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(102)), ((System.Byte)(153)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(71)), ((System.Byte)(33)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(102)), ((System.Byte)(102))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(93)), ((System.Byte)(38)), ((System.Byte)(157))));
      // This value, (0, 153, 255), is also the eleventh Neon color, so combining those two sets
      // puts duplicates in the list.
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(153)), ((System.Byte)(255))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(50)), ((System.Byte)(230))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(102)), ((System.Byte)(102)), ((System.Byte)(102))));
    }
    /// <summary>
    /// Appends twelve colors that mix near-neutral grays such as (37, 37, 37) and (210, 212, 205)
    /// with warm tones like (220, 157, 0). The order of the Add calls is the order of the entries
    /// in the list.
    /// </summary>
    private void SetMetalsColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(220)), ((System.Byte)(157)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(37)), ((System.Byte)(37)), ((System.Byte)(37))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(66)), ((System.Byte)(73)), ((System.Byte)(75))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(156)), ((System.Byte)(167)), ((System.Byte)(190))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(53)), ((System.Byte)(117)), ((System.Byte)(99))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(51)), ((System.Byte)(11))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(231)), ((System.Byte)(190)), ((System.Byte)(97))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(149)), ((System.Byte)(162)), ((System.Byte)(156))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(210)), ((System.Byte)(212)), ((System.Byte)(205))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(156)), ((System.Byte)(167)), ((System.Byte)(232))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(129)), ((System.Byte)(169)), ((System.Byte)(158))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(111)), ((System.Byte)(63)), ((System.Byte)(26))));
    }
    /// <summary>
    /// Appends twelve blues, violets and light tints; on an empty list entry 0 is the dark blue (9,
    /// 46, 113) and entry 9 the pale (222, 243, 248). A single set loaded into an empty list has
    /// valid indexes 0 through 11.
    /// </summary>
    private void SetCoolColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(9)), ((System.Byte)(46)), ((System.Byte)(113))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(112)), ((System.Byte)(139)), ((System.Byte)(192))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(117)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(139)), ((System.Byte)(211)), ((System.Byte)(229))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(68)), ((System.Byte)(34)), ((System.Byte)(133))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(153)), ((System.Byte)(153))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(38)), ((System.Byte)(66)), ((System.Byte)(155))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(223)), ((System.Byte)(226)), ((System.Byte)(239))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(24)), ((System.Byte)(155)), ((System.Byte)(197))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(222)), ((System.Byte)(243)), ((System.Byte)(248))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(92)), ((System.Byte)(70)), ((System.Byte)(157))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(213)), ((System.Byte)(206)), ((System.Byte)(229))));
    }
    /// <summary>
    /// Appends twelve entries beginning with (242, 0, 0) and (255, 127, 0). Its third color, (0,
    /// 145, 147), is also the last Vibrant color, so two sets can share a value and the list may
    /// hold duplicates when sets are combined.
    /// </summary>
    private void SetBeachColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(242)), ((System.Byte)(0)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(127)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(145)), ((System.Byte)(147))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(65)), ((System.Byte)(181)), ((System.Byte)(187))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(108)), ((System.Byte)(140)), ((System.Byte)(155))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(163)), ((System.Byte)(193)), ((System.Byte)(89))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(254)), ((System.Byte)(196)), ((System.Byte)(45))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(153)), ((System.Byte)(216)), ((System.Byte)(216))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(212)), ((System.Byte)(239)), ((System.Byte)(238))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(212)), ((System.Byte)(225)), ((System.Byte)(175))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(226)), ((System.Byte)(209)), ((System.Byte)(179))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(165)), ((System.Byte)(141)), ((System.Byte)(115))));
    }
    /// <summary>
    /// Appends twelve dark and muted colors, starting with (103, 0, 0). Like every method here, it
    /// needs paletteColorList to be non-null when called, since it calls Add on the field directly
    /// with no check.
    /// </summary>
    private void SetEarthtonesColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(103)), ((System.Byte)(0)), ((System.Byte)(0))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(176)), ((System.Byte)(56)), ((System.Byte)(30))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(49)), ((System.Byte)(25)), ((System.Byte)(5))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(112)), ((System.Byte)(77)), ((System.Byte)(24))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(43)), ((System.Byte)(52)), ((System.Byte)(55))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(67)), ((System.Byte)(89)), ((System.Byte)(94))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(158)), ((System.Byte)(100)), ((System.Byte)(52))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(81)), ((System.Byte)(38)), ((System.Byte)(53))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(205)), ((System.Byte)(159)), ((System.Byte)(61))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(97)), ((System.Byte)(90)), ((System.Byte)(38))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(168)), ((System.Byte)(153)), ((System.Byte)(89))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(110)), ((System.Byte)(132)), ((System.Byte)(137))));
    }
    /// <summary>
    /// Appends twelve colors running from (212, 14, 33) to (219, 213, 189). It takes no parameters
    /// and returns nothing, so its only effect is that the list grows by twelve.
    /// </summary>
    private void SetProduceColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(212)), ((System.Byte)(14)), ((System.Byte)(33))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(82)), ((System.Byte)(22)), ((System.Byte)(92))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(250)), ((System.Byte)(253)), ((System.Byte)(62))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(60)), ((System.Byte)(134)), ((System.Byte)(32))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(39)), ((System.Byte)(103)), ((System.Byte)(59))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(253)), ((System.Byte)(113)), ((System.Byte)(43))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(145)), ((System.Byte)(0)), ((System.Byte)(51))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(66)), ((System.Byte)(0)), ((System.Byte)(48))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(250)), ((System.Byte)(141)), ((System.Byte)(146))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(207)), ((System.Byte)(236)), ((System.Byte)(179))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(249)), ((System.Byte)(226)), ((System.Byte)(51))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(219)), ((System.Byte)(213)), ((System.Byte)(189))));
    }
    /// <summary>
    /// Appends twelve colors starting with (77, 167, 202). Its final entry repeats the third Beach
    /// color, so the first and last entries of these two sets can coincide once both are loaded.
    /// </summary>
    private void SetVibrantColors() {
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(77)), ((System.Byte)(167)), ((System.Byte)(202))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(241)), ((System.Byte)(97)), ((System.Byte)(17))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(67)), ((System.Byte)(31)), ((System.Byte)(114))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(102)), ((System.Byte)(161)), ((System.Byte)(101))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(190)), ((System.Byte)(213)), ((System.Byte)(42))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(241)), ((System.Byte)(158)), ((System.Byte)(31))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(230)), ((System.Byte)(28)), ((System.Byte)(126))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(59)), ((System.Byte)(73)), ((System.Byte)(159))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(229)), ((System.Byte)(24)), ((System.Byte)(13))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(245)), ((System.Byte)(221)), ((System.Byte)(36))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(174)), ((System.Byte)(2)), ((System.Byte)(126))));
      paletteColorList.Add(System.Drawing.Color.FromArgb(((System.Byte)(0)), ((System.Byte)(145)), ((System.Byte)(147))));
    }

		/// <summary>
		/// This is a verbatim string, so the backslashes stay literal path separators. The key is
		/// the product prefix followed by ChartWizard\, and the trailing backslash lets a subkey or
		/// value name be appended directly.
		/// </summary>
		private static string WIZARD_REGKEY_AUTORUN = Charting.GlobalConstants.RegistryHKLMProductName + @"ChartWizard\";
		/// <summary>
		/// Uses the same prefix with Designers\ChartTemplateSelector\ appended. Both keys follow
		/// any change to RegistryHKLMProductName, because each is a plain concatenation evaluated
		/// once during static initialization.
		/// </summary>
		private static string WIZARD_REGKEY_TEMPLATES = Charting.GlobalConstants.RegistryHKLMProductName + @"Designers\ChartTemplateSelector\";
	}
}
