using System.Collections;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting {
	//
	// AxisYPrimeList Class
	//
	public class AxisYPrimeList : AxisTypeListBase {
        /// <summary>
        /// Wraps the given collection through the base constructor, keeping its enumeration order.
        /// </summary>
        public AxisYPrimeList(System.Collections.ICollection c)
            : base(c) {
        }

        public AxisYPrimeList() {
        }

        /// <summary>
        /// Reset the mapping of the axis on the series drawings to -1
        /// which means no axis mapping
        /// </summary>
        public override void ClearAllMapping() {
          for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
            // Every series drawing's secondary vertical list index becomes -1, the no-axis value.
            grid.chart.GetSeriesDrawing(i).MapToYPrimeList = -1;
          }
        }

        /// <summary>
        /// Update the mapping of the SeriesDrawings that map to axis that will be deleted
        /// </summary>
        public override void UpdateMapping() {
          // mapping must be set -1 if it points to axis that will be deleted
          int lastIndex = Count - 1;
          for (int i = 0; i < grid.chart.SeriesDrawingList.Count; ++i) {
            // Only indices beyond the last valid position are reset; -1 and in-range indices
            // remain.
            if (grid.chart.GetSeriesDrawing(i).MapToYPrimeList > lastIndex) {
              grid.chart.GetSeriesDrawing(i).MapToYPrimeList = -1;
            }
          }
        }

        /// <summary>
        /// Arrange axis evenly in the area next to the grid
        /// </summary>
        public override void ArrangeEvenly() {
          // An empty list or missing grid returns at once, also keeping the divisor at two or
          // more.
          if (Count <= 0 || grid == null)
            return;

          int marginLength = 0;
          AxisPositionType gridAxisPosition = grid.AxisYPrime.AxisPosition;

          // Right and Auto use the right margin here, since this axis defaults to the right; Left
          // uses the left margin and other positions give zero offsets.
          if (gridAxisPosition == AxisPositionType.Left) {
            marginLength = grid.MarginAxisLeft;
          }
          else if (gridAxisPosition == AxisPositionType.Right || gridAxisPosition == AxisPositionType.Auto) {
            marginLength = grid.MarginAxisRight;
          }

          // The margin splits into Count + 1 gaps; a margin of 80 with 3 axes gives delta 20 and
          // offsets 20, 40 and 60.
          int delta = (int)((double)marginLength / ((double)Count + 1.0));

          int i = 1;
          foreach (AxisYPrime axis in this) {
            axis.Offset = i * delta;
            ++i;
          }
        }

		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the name we're given
		//
		public virtual AxisYPrime GetAxis(string name) {
			AxisYPrime toReturn = null; // preset to nothing found condition
			// locate named axis
			foreach(AxisYPrime Axis in this) {
				// The first axis with a matching name is returned; later duplicates are ignored.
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
		public virtual AxisYPrime this[string name] {
			get { return GetAxis(name); }
            set {
              AxisYPrime axis = GetAxis(name);
              if (axis != null) {
                base[IndexOf(axis)] = value;
              }
            }
        }
		//
		// Retrieves the reference to an axis defined
		// within this axist type list via the index we're given
		//
        public virtual AxisYPrime GetAxis(int index) {
            AxisYPrime toReturn = null;
            // Indices outside the list produce null, not an exception.
            if(index>=0 && index<Count)
                toReturn = (AxisYPrime)base[index];

            return toReturn;
        }
	}
}
