/*
 * Fills the wizard's shared paletteColorList with fixed sets of opaque colors, one private method
 * per named palette. Every method appends with Add and none clears the list first. Whatever the
 * list already holds stays in front of the new entries, and two calls in a row leave both sets in
 * one list. The three-argument Color.FromArgb overload sets alpha to 255, and it throws
 * ArgumentException if any channel is outside 0 to 255. Most palettes hold twelve colors, the
 * sequential ones hold nine and the web-safe one holds forty-five, so anything that picks entries
 * by index has to allow for these differing counts.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Designer {
    public partial class VBChartWizard : WizardBaseChartDesigner {
        /// <summary>
        /// Appends twelve colors whose hue steps from pure red through orange, yellow, green and
        /// blue to violet and a magenta-red, so consecutive entries sit next to each other on the
        /// color wheel.
        /// </summary>
        void SetRainbowColors() {
            paletteColorList.Add(Color.FromArgb(255, 0, 0));
            // Leading zeros such as 098 or 014 are plain decimal in C#, which has no octal
            // literals, so this color is red 255, green 98, blue 0.
            paletteColorList.Add(Color.FromArgb(255, 098, 0));
            paletteColorList.Add(Color.FromArgb(255, 144, 0));
            paletteColorList.Add(Color.FromArgb(255, 200, 0));
            paletteColorList.Add(Color.FromArgb(255, 255, 0));
            paletteColorList.Add(Color.FromArgb(140, 200, 0));
            paletteColorList.Add(Color.FromArgb(014, 172, 0));
            paletteColorList.Add(Color.FromArgb(000, 160, 196));
            paletteColorList.Add(Color.FromArgb(000, 095, 178));
            paletteColorList.Add(Color.FromArgb(000, 017, 168));
            paletteColorList.Add(Color.FromArgb(097, 0, 161));
            paletteColorList.Add(Color.FromArgb(198, 0, 125));
        }

        /// <summary>
        /// Appends nine colors in a sequential ramp from near white (255,255,229) to deep green
        /// (0,69,41). The red channel never rises from one entry to the next (255, 247, 217 down to
        /// 0, 0), so list order is light-to-dark order.
        /// </summary>
        void SetSequentialYellowGreenColors() {
            paletteColorList.Add(Color.FromArgb(255, 255, 229));
            paletteColorList.Add(Color.FromArgb(247, 252, 185));
            paletteColorList.Add(Color.FromArgb(217, 240, 163));
            paletteColorList.Add(Color.FromArgb(173, 221, 142));
            paletteColorList.Add(Color.FromArgb(120, 198, 121));
            paletteColorList.Add(Color.FromArgb(65, 171, 93));
            paletteColorList.Add(Color.FromArgb(35, 132, 67));
            paletteColorList.Add(Color.FromArgb(0, 104, 55));
            paletteColorList.Add(Color.FromArgb(0, 69, 41));
        }

        /// <summary>
        /// Appends nine blues from almost white (247,251,255) to dark navy (8,48,107). Each step
        /// lowers every channel or leaves it the same, and the last two reds are both 8, so a lower
        /// index means a lighter shade.
        /// </summary>
        void SetSequentialBlueColors() {
            paletteColorList.Add(Color.FromArgb(247, 251, 255));
            paletteColorList.Add(Color.FromArgb(222, 235, 247));
            paletteColorList.Add(Color.FromArgb(198, 219, 239));
            paletteColorList.Add(Color.FromArgb(158, 202, 225));
            paletteColorList.Add(Color.FromArgb(107, 174, 214));
            paletteColorList.Add(Color.FromArgb(66, 146, 198));
            paletteColorList.Add(Color.FromArgb(33, 113, 181));
            paletteColorList.Add(Color.FromArgb(8, 81, 156));
            paletteColorList.Add(Color.FromArgb(8, 48, 107));
        }

        /// <summary>
        /// Appends nine steps from near white through pale blue to deep purple (77,0,75). As in the
        /// other sequential sets, index 0 is the lightest entry and index 8 the darkest.
        /// </summary>
        void SetSequentialBlueVioletColors() {
            paletteColorList.Add(Color.FromArgb(247, 252, 253));
            paletteColorList.Add(Color.FromArgb(224, 236, 244));
            paletteColorList.Add(Color.FromArgb(191, 211, 230));
            paletteColorList.Add(Color.FromArgb(158, 188, 218));
            paletteColorList.Add(Color.FromArgb(140, 150, 198));
            paletteColorList.Add(Color.FromArgb(140, 107, 177));
            paletteColorList.Add(Color.FromArgb(136, 65, 157));
            paletteColorList.Add(Color.FromArgb(129, 15, 124));
            paletteColorList.Add(Color.FromArgb(77, 0, 75));
        }

        /// <summary>
        /// Appends nine greens from (247,252,245) to (0,68,27). Entry 5, (65,171,93), is the same
        /// color as entry 5 of the yellow-green ramp, so the two palettes meet in the middle.
        /// </summary>
        void SetSequentialGreenColors() {
            paletteColorList.Add(Color.FromArgb(247, 252, 245));
            paletteColorList.Add(Color.FromArgb(229, 245, 224));
            paletteColorList.Add(Color.FromArgb(199, 233, 192));
            paletteColorList.Add(Color.FromArgb(161, 217, 155));
            paletteColorList.Add(Color.FromArgb(116, 196, 118));
            paletteColorList.Add(Color.FromArgb(65, 171, 93));
            paletteColorList.Add(Color.FromArgb(35, 139, 69));
            paletteColorList.Add(Color.FromArgb(0, 109, 44));
            paletteColorList.Add(Color.FromArgb(0, 68, 27));
        }

        /// <summary>
        /// Appends nine colors from a pale pink (255,247,243) to dark violet (73,0,106). Red stays
        /// at 221 or above for the first six entries while green falls from 247 to 52, which moves
        /// the hue toward magenta before the whole color darkens.
        /// </summary>
        void SetSequentialPinkVioletColors() {
            paletteColorList.Add(Color.FromArgb(255, 247, 243));
            paletteColorList.Add(Color.FromArgb(253, 224, 221));
            paletteColorList.Add(Color.FromArgb(252, 197, 192));
            paletteColorList.Add(Color.FromArgb(250, 159, 181));
            paletteColorList.Add(Color.FromArgb(247, 104, 161));
            paletteColorList.Add(Color.FromArgb(221, 52, 151));
            paletteColorList.Add(Color.FromArgb(174, 1, 126));
            paletteColorList.Add(Color.FromArgb(122, 1, 119));
            paletteColorList.Add(Color.FromArgb(73, 0, 106));
        }

        /// <summary>
        /// Appends nine reds from (255,245,240) down to (103,0,13). Green and blue drop much faster
        /// than red, so saturation grows as lightness falls.
        /// </summary>
        void SetSequentialRedColors() {
            paletteColorList.Add(Color.FromArgb(255, 245, 240));
            paletteColorList.Add(Color.FromArgb(254, 224, 210));
            paletteColorList.Add(Color.FromArgb(252, 187, 161));
            paletteColorList.Add(Color.FromArgb(252, 146, 114));
            paletteColorList.Add(Color.FromArgb(251, 106, 074));
            paletteColorList.Add(Color.FromArgb(239, 59, 044));
            paletteColorList.Add(Color.FromArgb(203, 024, 029));
            paletteColorList.Add(Color.FromArgb(165, 15, 021));
            paletteColorList.Add(Color.FromArgb(103, 0, 13));
        }

        /// <summary>
        /// Appends nine colors from pale yellow (255,255,204) through orange to dark red
        /// (128,0,38). Green falls at each step until it reaches 0 in the last two entries, and
        /// that shift carries the hue from yellow to red.
        /// </summary>
        void SetSequentialYellowRedColors() {
            paletteColorList.Add(Color.FromArgb(255, 255, 204));
            paletteColorList.Add(Color.FromArgb(255, 237, 160));
            paletteColorList.Add(Color.FromArgb(254, 217, 118));
            paletteColorList.Add(Color.FromArgb(254, 178, 076));
            paletteColorList.Add(Color.FromArgb(253, 141, 060));
            paletteColorList.Add(Color.FromArgb(252, 078, 042));
            paletteColorList.Add(Color.FromArgb(227, 026, 028));
            paletteColorList.Add(Color.FromArgb(189, 0, 38));
            paletteColorList.Add(Color.FromArgb(128, 0, 38));
        }

        /// <summary>
        /// Appends twelve colors in a diverging ramp. Dark violet sits at index 0 and lightens to a
        /// neutral light grey at index 5, then the colors darken through greens to (0,44,0) at
        /// index 11. The midpoint is at index 5 rather than the centre of twelve, so the green side
        /// has six entries against five on the violet side.
        /// </summary>
        void SetDivergeVioletGreenColors() {
            paletteColorList.Add(Color.FromArgb(64, 0, 75));
            paletteColorList.Add(Color.FromArgb(118, 42, 131));
            paletteColorList.Add(Color.FromArgb(153, 112, 171));
            paletteColorList.Add(Color.FromArgb(194, 165, 207));
            paletteColorList.Add(Color.FromArgb(231, 212, 232));
            // This is the lightest, near-neutral entry, where the violet and green halves meet.
            paletteColorList.Add(Color.FromArgb(247, 247, 247));
            paletteColorList.Add(Color.FromArgb(217, 240, 211));
            paletteColorList.Add(Color.FromArgb(168, 216, 183));
            paletteColorList.Add(Color.FromArgb(090, 174, 97));
            paletteColorList.Add(Color.FromArgb(027, 120, 55));
            paletteColorList.Add(Color.FromArgb(0, 78, 27));
            paletteColorList.Add(Color.FromArgb(0, 44, 0));
        }

        /// <summary>
        /// Appends twelve colors that diverge from dark brown (84,48,5) at index 0, through
        /// near-grey at index 5, to dark teal and finally (0,40,20) at index 11. It uses the same
        /// split of five entries before the midpoint and six after it as the other diverging sets.
        /// </summary>
        void SetDivergeBrownBlueColors() {
            paletteColorList.Add(Color.FromArgb(84, 48, 5));
            paletteColorList.Add(Color.FromArgb(140, 81, 10));
            paletteColorList.Add(Color.FromArgb(191, 129, 45));
            paletteColorList.Add(Color.FromArgb(223, 194, 125));
            paletteColorList.Add(Color.FromArgb(246, 232, 195));
            // The grey midpoint uses 245 in every channel, slightly darker than the 247 greys in
            // the violet-green and pink-green sets.
            paletteColorList.Add(Color.FromArgb(245, 245, 245));
            paletteColorList.Add(Color.FromArgb(199, 234, 229));
            paletteColorList.Add(Color.FromArgb(128, 205, 193));
            paletteColorList.Add(Color.FromArgb(53, 151, 143));
            paletteColorList.Add(Color.FromArgb(1, 102, 94));
            paletteColorList.Add(Color.FromArgb(0, 60, 48));
            paletteColorList.Add(Color.FromArgb(0, 40, 20));
        }                       

        /// <summary>
        /// Appends a diverging set from dark magenta (142,1,82), through (247,247,247) at index 5,
        /// to dark green (0,68,22). The pink side has five entries and the green side six.
        /// </summary>
        void SetDivergePinkGreenColors() {
            paletteColorList.Add(Color.FromArgb(142, 1, 82));
            paletteColorList.Add(Color.FromArgb(197, 27, 125));
            paletteColorList.Add(Color.FromArgb(222, 119, 174));
            paletteColorList.Add(Color.FromArgb(241, 182, 218));
            paletteColorList.Add(Color.FromArgb(253, 224, 239));
            paletteColorList.Add(Color.FromArgb(247, 247, 247));
            paletteColorList.Add(Color.FromArgb(230, 245, 208));
            paletteColorList.Add(Color.FromArgb(184, 255, 134));
            paletteColorList.Add(Color.FromArgb(127, 188, 65));
            paletteColorList.Add(Color.FromArgb(74, 146, 33));
            paletteColorList.Add(Color.FromArgb(39, 100, 25));
            paletteColorList.Add(Color.FromArgb(0, 68, 22));
        }

        /// <summary>
        /// Appends twelve colors from dark red (165,0,38) through orange and a pale yellow midpoint
        /// at index 5 to dark blue-violet (39,24,129). Entries 2, 3 and 5 are the same colors as
        /// the matching entries of the red-violet palette below.
        /// </summary>
        void SetDivergeRustBlueColors() {
            paletteColorList.Add(Color.FromArgb(165, 0, 38));
            paletteColorList.Add(Color.FromArgb(215, 48, 39));
            paletteColorList.Add(Color.FromArgb(244, 109, 67));
            paletteColorList.Add(Color.FromArgb(253, 174, 97));
            paletteColorList.Add(Color.FromArgb(254, 224, 144));
            // The midpoint here is pale yellow (255,255,191) rather than grey, so the light end of
            // this palette is tinted.
            paletteColorList.Add(Color.FromArgb(255, 255, 191));
            paletteColorList.Add(Color.FromArgb(224, 243, 248));
            paletteColorList.Add(Color.FromArgb(171, 217, 233));
            paletteColorList.Add(Color.FromArgb(116, 173, 209));
            paletteColorList.Add(Color.FromArgb(69, 117, 180));
            paletteColorList.Add(Color.FromArgb(49, 54, 149));
            paletteColorList.Add(Color.FromArgb(39, 24, 129));
        }

        /// <summary>
        /// Appends twelve colors from dark red (158,1,66), through the same pale yellow midpoint at
        /// index 5 as the rust-blue set, then yellow-green, teal and blue to purple (84,39,136). It
        /// therefore crosses more hues than the two-hue diverging ramps above.
        /// </summary>
        void SetDivergeRedVioletColors() {
            paletteColorList.Add(Color.FromArgb(158, 1, 66));
            paletteColorList.Add(Color.FromArgb(213, 62, 79));
            paletteColorList.Add(Color.FromArgb(244, 109, 67));
            paletteColorList.Add(Color.FromArgb(253, 174, 97));
            paletteColorList.Add(Color.FromArgb(254, 224, 139));
            paletteColorList.Add(Color.FromArgb(255, 255, 191));
            paletteColorList.Add(Color.FromArgb(230, 245, 152));
            paletteColorList.Add(Color.FromArgb(171, 221, 164));
            paletteColorList.Add(Color.FromArgb(102, 194, 165));
            paletteColorList.Add(Color.FromArgb(50, 136, 189));
            paletteColorList.Add(Color.FromArgb(94, 79, 162));
            paletteColorList.Add(Color.FromArgb(84, 39, 136));
        }

        /// <summary>
        /// Appends twelve light, muted colors. Neighbouring entries jump between unrelated hues, so
        /// the order carries no light-to-dark meaning and entries can be told apart by hue alone.
        /// </summary>
        void SetStoneWashedColors() {
            paletteColorList.Add(Color.FromArgb(141, 211, 199));
            paletteColorList.Add(Color.FromArgb(255, 255, 179));
            paletteColorList.Add(Color.FromArgb(190, 186, 218));
            paletteColorList.Add(Color.FromArgb(251, 128, 114));
            paletteColorList.Add(Color.FromArgb(128, 177, 211));
            paletteColorList.Add(Color.FromArgb(253, 180, 98));
            paletteColorList.Add(Color.FromArgb(179, 222, 105));
            paletteColorList.Add(Color.FromArgb(252, 205, 229));
            paletteColorList.Add(Color.FromArgb(217, 217, 217));
            paletteColorList.Add(Color.FromArgb(188, 128, 189));
            paletteColorList.Add(Color.FromArgb(204, 235, 197));
            // SteelBlue is the one named color in these palettes. Equals and == on
            // System.Drawing.Color compare name state as well as channels, so this entry is not
            // equal to Color.FromArgb(70,130,180) even though the channels match. Compare with
            // ToArgb when matching against it.
            paletteColorList.Add(Color.SteelBlue);
        }

        /// <summary>
        /// Appends forty-five colors in which each channel is one of the six levels 0, 51, 102,
        /// 153, 204 and 255. The order runs roughly by hue, from pinks and magentas through blues,
        /// greens and yellows to oranges, browns and reds.
        /// </summary>
        void SetWebSafeColors() {
            paletteColorList.Add(Color.FromArgb(255, 0, 51));
            paletteColorList.Add(Color.FromArgb(204, 51, 153));
            paletteColorList.Add(Color.FromArgb(255, 153, 255));
            paletteColorList.Add(Color.FromArgb(255, 102, 153));
            paletteColorList.Add(Color.FromArgb(255, 51, 255));
            paletteColorList.Add(Color.FromArgb(204, 51, 255));
            paletteColorList.Add(Color.FromArgb(204, 153, 204));
            paletteColorList.Add(Color.FromArgb(102, 51, 255));
            paletteColorList.Add(Color.FromArgb(0, 0, 255));
            paletteColorList.Add(Color.FromArgb(0, 102, 204));
            paletteColorList.Add(Color.FromArgb(153, 204, 255));
            paletteColorList.Add(Color.FromArgb(0, 153, 204));
            paletteColorList.Add(Color.FromArgb(51, 153, 255));
            paletteColorList.Add(Color.FromArgb(51, 255, 255));
            paletteColorList.Add(Color.FromArgb(0, 255, 204));
            paletteColorList.Add(Color.FromArgb(0, 255, 153));
            paletteColorList.Add(Color.FromArgb(51, 153, 051));
            paletteColorList.Add(Color.FromArgb(102, 204, 153));
            paletteColorList.Add(Color.FromArgb(204, 255, 153));
            paletteColorList.Add(Color.FromArgb(051, 255, 051));
            paletteColorList.Add(Color.FromArgb(153, 204, 102));
            paletteColorList.Add(Color.FromArgb(153, 204, 000));
            paletteColorList.Add(Color.FromArgb(204, 255, 102));
            paletteColorList.Add(Color.FromArgb(204, 204, 000));
            paletteColorList.Add(Color.FromArgb(102, 102, 000));
            paletteColorList.Add(Color.FromArgb(204, 204, 153));
            paletteColorList.Add(Color.FromArgb(255, 255, 204));
            paletteColorList.Add(Color.FromArgb(255, 255, 153));
            paletteColorList.Add(Color.FromArgb(255, 255, 051));
            paletteColorList.Add(Color.FromArgb(255, 204, 000));
            paletteColorList.Add(Color.FromArgb(204, 153, 051));
            paletteColorList.Add(Color.FromArgb(255, 153, 000));
            paletteColorList.Add(Color.FromArgb(153, 051, 000));
            paletteColorList.Add(Color.FromArgb(255, 153, 102));
            paletteColorList.Add(Color.FromArgb(255, 102, 051));
            paletteColorList.Add(Color.FromArgb(255, 153, 051));
            paletteColorList.Add(Color.FromArgb(102, 051, 051));
            paletteColorList.Add(Color.FromArgb(153, 102, 102));
            paletteColorList.Add(Color.FromArgb(153, 051, 051));
            paletteColorList.Add(Color.FromArgb(204, 102, 102));
            paletteColorList.Add(Color.FromArgb(255, 204, 204));
            paletteColorList.Add(Color.FromArgb(255, 102, 102));
            // Pure red (255,0,0) is also the first entry of both the rainbow and primary palettes,
            // so mixing these sets can put the same color in the list twice.
            paletteColorList.Add(Color.FromArgb(255, 000, 000));
            paletteColorList.Add(Color.FromArgb(204, 153, 102));
            paletteColorList.Add(Color.FromArgb(255, 204, 153));
        }

        /// <summary>
        /// Appends twelve strong colors. The first six step through red, orange, yellow, green,
        /// blue and purple, and the last six are a second round of lighter or shifted tones, so the
        /// first six entries alone already cover distinct hues.
        /// </summary>
        void SetPrimaryColors() {
            paletteColorList.Add(Color.FromArgb(255, 0, 0));
            paletteColorList.Add(Color.FromArgb(255, 125, 0));
            paletteColorList.Add(Color.FromArgb(255, 255, 0));
            paletteColorList.Add(Color.FromArgb(0, 200, 0));
            paletteColorList.Add(Color.FromArgb(0, 0, 200));
            paletteColorList.Add(Color.FromArgb(100, 0, 150));
            paletteColorList.Add(Color.FromArgb(255, 0, 100));
            paletteColorList.Add(Color.FromArgb(255, 190, 100));
            paletteColorList.Add(Color.FromArgb(180, 230, 0));
            paletteColorList.Add(Color.FromArgb(0, 100, 150));
            paletteColorList.Add(Color.FromArgb(100, 0, 255));
            paletteColorList.Add(Color.FromArgb(200, 0, 200));            
        }

        /// <summary>
        /// Appends twelve colors that alternate deep and bright tones of red, pink, yellow, green,
        /// blue and purple, with no light-to-dark order.
        /// </summary>
        void SetGardenColors() {
            paletteColorList.Add(Color.FromArgb(149, 0, 36));
            paletteColorList.Add(Color.FromArgb(240, 48, 96));
            paletteColorList.Add(Color.FromArgb(247, 224, 64));
            paletteColorList.Add(Color.FromArgb(148, 206, 35));
            paletteColorList.Add(Color.FromArgb(85, 75, 160));
            paletteColorList.Add(Color.FromArgb(129, 23, 136));
            paletteColorList.Add(Color.FromArgb(245, 134, 157));
            paletteColorList.Add(Color.FromArgb(247, 181, 30));
            paletteColorList.Add(Color.FromArgb(157, 187, 149));
            paletteColorList.Add(Color.FromArgb(67, 117, 65));
            paletteColorList.Add(Color.FromArgb(134, 139, 193));
            paletteColorList.Add(Color.FromArgb(76, 0, 74));
        }

        /// <summary>
        /// Appends twelve reds, oranges, yellows and olive greens. Blue is 0 in every entry except
        /// index 5 (40), index 9 (100) and index 10 (25), and that low blue keeps every entry on
        /// the warm side.
        /// </summary>
        void SetWarmColors() {
            paletteColorList.Add(Color.FromArgb(150, 000, 000));
            paletteColorList.Add(Color.FromArgb(250, 000, 000));
            paletteColorList.Add(Color.FromArgb(250, 110, 000));
            paletteColorList.Add(Color.FromArgb(125, 125, 000));
            paletteColorList.Add(Color.FromArgb(175, 230, 000));
            paletteColorList.Add(Color.FromArgb(220, 240, 040));
            paletteColorList.Add(Color.FromArgb(200, 070, 000));
            paletteColorList.Add(Color.FromArgb(255, 190, 000));
            paletteColorList.Add(Color.FromArgb(255, 255, 000));
            paletteColorList.Add(Color.FromArgb(255, 200, 100));
            paletteColorList.Add(Color.FromArgb(210, 025, 025));
            paletteColorList.Add(Color.FromArgb(150, 175, 000));
        }

        /// <summary>
        /// Appends twelve mostly dark, saturated colors. Entries 3 and 5, (0,0,60) and (0,35,15),
        /// are close to black, while entries 6 to 8 add a brighter orange, a teal and a sky blue.
        /// </summary>
        void SetRichColors() {
            paletteColorList.Add(Color.FromArgb(207, 051, 000));
            paletteColorList.Add(Color.FromArgb(148, 000, 000));
            paletteColorList.Add(Color.FromArgb(005, 50, 95));
            paletteColorList.Add(Color.FromArgb(000, 000, 60));
            paletteColorList.Add(Color.FromArgb(090, 000, 090));
            paletteColorList.Add(Color.FromArgb(000, 035, 015));
            paletteColorList.Add(Color.FromArgb(255, 100, 000));
            paletteColorList.Add(Color.FromArgb(000, 148, 148));
            paletteColorList.Add(Color.FromArgb(000, 156, 207));
            paletteColorList.Add(Color.FromArgb(060, 000, 060));
            paletteColorList.Add(Color.FromArgb(95, 50, 010));
            paletteColorList.Add(Color.FromArgb(040, 90, 0));
        }

    }
}
