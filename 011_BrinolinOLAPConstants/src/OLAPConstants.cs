namespace Brinolin.OLAP.Constants
{
	/// <summary>
	/// Enumerations shared by the grid, chart and drilling code. Each member has an explicit value,
	/// so renumbering changes the meaning of any value already stored or cast as an int.
	/// </summary>
	public class OLAPConstants{
		public enum Axis{
			Column=0,
			Row=1,
			Data=2
		}
	
		public enum DrillAction
		{
			DrillDown=0,
			DrillUp=1,
			NoDrill=2,
            Level=3,
			DefaultMember=4,
			KeepChildren=5
		}
	
		/// <summary>
		/// The same names appear in Constant.Filter with other numbers, so convert between the two
		/// enums by name, never by casting the int.
		/// </summary>
		public enum FilterMode{
			Above=0,
			Below=1,
			Between=2,
			TopCount=3,
			BottomCount=4,
			BottomPercent=5,
			TopPercent=6,
			TopSum=7,
			BottomSum=8,
			None=9
		}

		public enum OLAPContent{
			Spreadsheet=0,
			Chart=1,
			Treemap=2,
			Gauge=3,
			ReportDesigner=4,
            PerspectiveChart=5,
			// None: no content yet. The rest are types the client only names in its checks and icon
			// lists; no view is built for them.
			None=-1,
			ClusterChart=6, Crosstab=7, DataNotRequired=8, EXPLORER=9, Image=11, OLAPCustomData=12,
			OLAPData=13, OlapPivot=14, OWCGrid=15, Pivot=16, PivotChart=17, PivotTable=18, Textbox=19
		}

		public enum SortDirection
		{
			ASC=0,
			DESC=1,
			BASC=2,
			BDESC=3,
			NONE=4
		}
	}
}
