using System.Collections;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting {
	//
	// AxisXPrimeList Class
	//
    public class AxisXPrimeList : AxisTypeListBase {
        /// <summary>
        /// Wraps the given collection through the base constructor, so items keep the order the
        /// collection enumerates them in.
        /// </summary>
        public AxisXPrimeList(System.Collections.ICollection c)
            : base(c) {
        }

        public AxisXPrimeList() {
        }

    /// <summary>
    /// Reset the mapping of the axis on the series drawings to -1
    /// which means no axis mapping
    /// </summary>
    public override void ClearAllMapping() {
      // Sets every series drawing's secondary horizontal list index to -1, the no-axis value,
      // whatever it pointed at before.
      for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
        grid.chart.GetSeriesDrawing(i).MapToXPrimeList = -1;
      }
    }

    /// <summary>
    /// Update the mapping of the SeriesDrawings that map to axis that will be deleted
    /// </summary>
    public override void UpdateMapping() {
      // mapping must be set -1 if it points to axis that will be deleted
      int lastIndex = Count - 1;
      for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
        // Only indices past the last valid position are reset; a -1 or an index still inside the
        // list is left as is.
        if (grid.chart.GetSeriesDrawing(i).MapToXPrimeList > lastIndex) {
          grid.chart.GetSeriesDrawing(i).MapToXPrimeList = -1;
        }
      }
    }

    /// <summary>
    /// Arrange axis evenly in the area next to the grid
    /// </summary>
    public override void ArrangeEvenly() {
      // Nothing to space with an empty list or without a grid; this guard also keeps the divisor
      // below at two or more.
      if (Count <= 0 || grid == null)
        return;

      int marginLength = 0;
      AxisPositionType gridAxisPosition = grid.AxisXPrime.AxisPosition;

      // Bottom takes the bottom margin, Top and Auto take the top margin, and any other position
      // leaves the length at zero so all offsets become zero.
      if (gridAxisPosition == AxisPositionType.Bottom) {
        marginLength = grid.MarginAxisBottom;
      }
      else if (gridAxisPosition == AxisPositionType.Top || gridAxisPosition == AxisPositionType.Auto) {
        marginLength = grid.MarginAxisTop;
      }

      // The margin is cut into Count + 1 equal gaps so no axis sits on either edge; with a margin
      // of 60 and 2 axes, delta is 20 and the offsets are 20 and 40.
      int delta = (int)((double)marginLength / (double)((double)Count + 1.0));

      int i = 1;
      // Offsets follow enumeration order, so the first axis in the list lies nearest the grid.
      foreach (AxisXPrime axis in this) {
        axis.Offset = i * delta;
        ++i;
      }
    }

		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the name we're given
		//
		public virtual AxisXPrime GetAxis(string name) {
			AxisXPrime toReturn = null; // preset to nothing found condition
			// locate named axis
			foreach(AxisXPrime Axis in this) {
				// The first axis whose name matches wins; later axes with the same name are never
				// returned.
				if(Axis.Name==name) {
					toReturn = Axis; // found
					break;
                }
            }
			// Null when no axis carries the name.
			return toReturn;
        }
		//
		// The "Indexer" we name is what allows us to make
		// calls to a collection via an index to obtain
		// a specific [element] or [property]
		//
    public virtual AxisXPrime this[string name] {
        get { return GetAxis(name); }
        set {
          AxisXPrime axis = GetAxis(name);
          if (axis != null) {
            base[IndexOf(axis)] = value;
          }
        }
    }
		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the index we're given
		//
        public virtual AxisXPrime GetAxis(int index) {
            AxisXPrime toReturn = null;
            // Out-of-range indices give null rather than an exception.
            if (index >= 0 && index < Count)
                toReturn = (AxisXPrime)base[index];

            return toReturn;
        }
    }
}
