using System.Collections;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting {
	//
	// AxisYList Class
	//
	public class AxisYList : AxisTypeListBase {
        /// <summary>
        /// Wraps the given collection through the base constructor, keeping its enumeration order.
        /// </summary>
        public AxisYList(System.Collections.ICollection c)
            : base(c) {
        }

        public AxisYList() {
        }

    /// <summary>
    /// Reset the mapping of the axis on the series drawings to -1
    /// which means no axis mapping
    /// </summary>
    public override void ClearAllMapping() {
      // Sets every series drawing's vertical list index to -1, meaning no vertical axis mapping.
      for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
        grid.chart.GetSeriesDrawing(i).MapToYList = -1;
      }
    }

    /// <summary>
    /// Update the mapping of the SeriesDrawings that map to axis that will be deleted
    /// </summary>
    public override void UpdateMapping() {
      // mapping must be set -1 if it points to axis that will be deleted
      int lastIndex = Count - 1;
      for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
        // Resets only indices past the last valid position; -1 and in-range indices stay.
        if (grid.chart.GetSeriesDrawing(i).MapToYList > lastIndex) {
          grid.chart.GetSeriesDrawing(i).MapToYList = -1;
        }
      }
    }

    /// <summary>
    /// Arrange axis evenly in the area next to the grid
    /// </summary>
    public override void ArrangeEvenly() {
      // Empty list or missing grid returns early, which also keeps the divisor at two or more.
      if (Count <= 0 || grid == null)
        return;

      int marginLength = 0;
      AxisPositionType gridAxisPosition = grid.AxisY.AxisPosition;

      // Left and Auto use the left margin, Right the right margin; any other position gives zero
      // offsets.
      if (gridAxisPosition == AxisPositionType.Left || gridAxisPosition == AxisPositionType.Auto) {
        marginLength = grid.MarginAxisLeft;
      }
      else if (gridAxisPosition == AxisPositionType.Right) {
        marginLength = grid.MarginAxisRight;
      }

      // Count + 1 equal gaps keep axes off both edges; a margin of 90 with 2 axes gives delta 30
      // and offsets 30 and 60.
      int delta = (int)((double)marginLength / ((double)Count + 1.0));

      int i = 1;
      foreach (AxisY axis in this) {
        axis.Offset = i * delta;
        ++i;
      }
    }
		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the name we're given
		//
		public virtual AxisY GetAxis(string name) {
			AxisY toReturn = null; // preset to nothing found condition
			// locate named axis
			foreach(AxisY Axis in this) {
				// First match by name is returned; duplicates after it are unreachable by name.
				if(Axis.Name==name) {
					toReturn = Axis; // found
					break;
                }
            }
			return toReturn;
        }
		//
		// The "Indexer" we name is what allows us to make
		// calls to a collection via an index to obtain
		// a specific [element] or [property]
		//
		public virtual AxisY this[string name] {
			get { return GetAxis(name); }
            set {
              AxisY axis = GetAxis(name);
                if(axis!=null) {
                    base[IndexOf(axis)] = value;
                }
            }
        }
		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the index we're given
		//
        public virtual AxisY GetAxis(int index) {
            AxisY toReturn = null;
            // Out-of-range indices return null instead of throwing.
            if(index>=0 && index<Count)
                toReturn = (AxisY)base[index];

            return toReturn;
        }
	}
}
