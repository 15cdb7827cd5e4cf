/*
 * Gathers the shared vocabulary of the OLAP client into one class of compile-time constants: XML
 * element names, slash-joined element paths built from those names, operation and field names,
 * user-facing help sentences, and a set of nested enums. Nothing here runs, because every member
 * is a const or an enum member, so other code reads values such as Constant.csMethod or
 * Constant.MenuItems.Refresh. C# copies const and enum values into each assembly that uses them at
 * compile time, so a changed value reaches another assembly only after that assembly is rebuilt.
 * Several enums give different numbers to members with the same name, so values should be matched
 * by name rather than by int when moving between them.
 */
using System;
using System.Xml;
using System.Data;

namespace Brinolin.OLAP.Constants{
	/// <summary>
	/// Holds only const fields, three nested classes and nested enums; no field is ever assigned at
	/// run time, so an instance carries no data of its own.
	/// </summary>
	public class Constant
	{
		/// <summary>
		/// Element names. XML names are case-sensitive, so the exact capitalisation of each value
		/// is what has to match the document text.
		/// </summary>
		public const string csXML="XML";
		public const string csMethods="Methods";
		public const string csMethod="Method";
		public const string csParamList="ParamList";
		public const string csParams="Params";
		public const string csParameter="Parameter";
		public const string csParameters="Parameters";
		public const string csParam="Param";
		public const string csClass="Class";		
		public const string csObject="Object";
		public const string csObjects="Objects";
		public const string csMetaParameterList="MetaParameterList";
		public const string csMetaParameters="MetaParameters";
		public const string csMetaParameter="MetaParameter";
		/// <summary>
		/// Each path joins element names from this class with '/', root first. For example,
		/// csObjectPath is csObjectsPath + "/" + csObject, giving "XML/Objects/Object". The
		/// segments are written out as literals, so renaming an element constant such as csObject
		/// does not update the paths, and both have to be edited together.
		/// </summary>
		public const string csObjectsPath="XML/Objects";
		public const string csObjectPath="XML/Objects/Object";
		public const string csMethodsPath="XML/Methods";
		public const string csMethodPath="XML/Methods/Method";
		/// <summary>
		/// The method branch goes four levels below Methods:
		/// XML/Methods/Method/ParamList/Params/Param, each step matching csMethods, csMethod,
		/// csParamList, csParams and csParam in turn. csParameter, csParameters and csMetaParameter
		/// appear in no path.
		/// </summary>
		public const string csParamListPath="XML/Methods/Method/ParamList";
		public const string csParamsPath="XML/Methods/Method/ParamList/Params";
		public const string csParamPath="XML/Methods/Method/ParamList/Params/Param";
		public const string csMetaParameterListPath="XML/Objects/Object/MetaParameterList";
		public const string csMetaParametersPath="XML/Objects/Object/MetaParameterList/MetaParameters";
		/// <summary>
		/// Places the DataSet element under each Method, beside ParamList, and not under the
		/// Objects branch.
		/// </summary>
		public const string csDataSetPath="XML/Methods/Method/DataSet";
		/// <summary>
		/// Views has only a container path, while Formulas has both a container and an item path,
		/// in the same Container/Item shape as Objects/Object.
		/// </summary>
		public const string csViewsPath="XML/Views";
		public const string csFormulasPath="XML/Formulas";
		public const string csFormulaPath="XML/Formulas/Formula";
		/// <summary>
		/// Follows the description|pattern pair format of the Windows Forms file dialog Filter
		/// property. The text before '|' is what the dialog shows, and the '*.cla' after it selects
		/// files. Further pairs would be appended with more '|' separators.
		/// </summary>
		public const string csOpenFileDialogFilter="Claudia files (*.cla)|*.cla";
		public const string csFormulas="Formulas";
		public const string csFormula="Formula";
		public const string csCustomPanel="CustomPanel";
		/// <summary>
		/// Contains angle brackets, so unlike the neighbouring names it cannot serve as an XML
		/// element name; it reads as a display value.
		/// </summary>
		public const string csViewAll="<All>";
		public const string csTab="Tab";
		public const string csForm="Form";
		public const string csViews="Views";
		public const string csView="View";
		public const string csLevelName="LevelName";
		public const string csChildCount="ChildCount";
		public const string csStructure="Structure";
		public const string csType="Type";
		public const string csServer="Server";
		public const string csCube="Cube";
		public const string csDimension="Dimension";
		public const string csHierarchy="Hierarchy";
		public const string csLevel="Level";
		public const string csUniqueName="UniqueName";
		public const string csUser="User";
		public const string csProvider="Provider";
		public const string csInitialCatalog="InitialCatalog";
		public const string csDataSet="DataSet";
		public const string csDataSets="DataSets";
		public const string csDatabase="Database";
		/// <summary>
		/// Its value starts lower-case, unlike the element names around it. Because XML matching is
		/// case-sensitive, csname matches "name" and not "Name".
		/// </summary>
		public const string csname="name";
		public const string csCatalog="Catalog";
		public const string csRecursive="Recursive";
		public const string csToLevel="ToLevel";
		public const string csDescription="Description";
		public const string csTag="Tag";
		public const string csMember="Member";
		public const string csIndex="Index";
		public const string csIncludeAllLevels="IncludeAllLevels";
		public const string csItem="Item";
		public const string csADOMD="ADOMD";
		public const string csConnection="Connection";
		public const string csEntityTypeID="EntityTypeID";
		public const string csLevelDepth="LevelDepth";
		public const string csCustomTreeNode="CustomTreeNode";
		public const string csCustomButton="CustomButton";
		public const string csRows="Rows";
		public const string csCols="Cols";
		public const string csRow="Row";
		public const string csCol="Col";
		public const string csIncludeAll="IncludeAll";
		public const string csMDX="MDX";
		public const string csAfter="After";
		public const string csBefore="Before";
		public const string csChild="Child";
		/// <summary>
		/// STANDARDCOLS/STANDARDROWS and SAVECOLS/SAVEROWS form two column-and-row pairs of plain
		/// ints. Nothing in this class ties them to any other member.
		/// </summary>
		public const int STANDARDCOLS=19;
		public const int STANDARDROWS=8193;
		public const int SAVECOLS=13;
		public const int SAVEROWS=21;
		public const string csCaption="Caption";		
		public const string csClaudia="Claudia";
		public const string csEntity="Entity";
		public const string csEntityInsert="EntityInsert";
		public const string csEntityFind="EntityFind";
		public const string csEntityDelete="EntityDelete";
		public const string csEntityID="EntityID";
		public const string csParentEntityTypeID="ParentEntityTypeID";
		public const string csParentEntityID="ParentEntityID";
		public const string csUserID="UserID";
		public const string csServerBrowserInsert="ServerBrowserInsert";
		public const string csMemberBrowserInsert="MemberBrowserInsert";
		public const string csDataBrowserInsert="DataBrowserInsert";
		public const string csDimensionInsert="DimensionInsert";
		/// <summary>
		/// A one-character string "|", the same character that divides csOpenFileDialogFilter into
		/// its parts. Splitting that filter on csSeparator would therefore cut it in two.
		/// </summary>
		public const string csSeparator="|";
		public const string csFolder="Folder";
		public const string csProject="Project";
		/// <summary>
		/// csInputboxTitle and csMessageBoxCaption hold the same text but are separate constants,
		/// so changing one leaves the other unchanged.
		/// </summary>
		public const string csInputboxTitle="Notification";
		public const string csMessageBoxCaption="Notification";
		public const string csTabOrder="TabOrder";
		public const string csTabType="TabType";
		public const string csViewType="ViewType";
		public const string csAxis="Axis";
		public const string csMemberBrowser="MemberBrowser";
		public const string csDataBrowser="DataBrowser";
		public const string csAxisID="AxisID";
		public const string csResultStatus="ResultStatus";

		/// <summary>
		/// Names from here keep the pattern seen above: an entity name plus Find or Insert, for
		/// example csRole, csRoleFind and csRoleInsert.
		/// </summary>
		public const string csUserName="UserName";
		public const string csEntityPropertyInsert="EntityPropertyInsert";
		public const string csEntityPropertyFind="EntityPropertyFind";
		public const string csEntityProperty="EntityProperty";
		public const string csEntityTypeProperty="EntityTypeProperty";
		public const string csShared="Shared";
		public const string csRead="Read";
		public const string csWrite="Write";
		public const string csUsers="Users";
		public const string csRoles="Roles";
		public const string csUserFind="UserFind";
		public const string csFirstName="FirstName";
		public const string csLastName="LastName";
		public const string csEmail="Email";
		public const string csWorkPhone="WorkPhone";
		public const string csHomePhone="HomePhone";
		public const string csMobilePhone="MobilePhone";
		public const string csAddress="Address";
		public const string csZipCode="ZipCode";
		public const string csTown="Town";
		public const string csCountry="Country";
		public const string csUserInsert="UserInsert";
		public const string csPassWord="PassWord";
		public const string csStatus="Status";
		public const string csRight="Right";
		public const string csRightFind="RightFind";
		public const string csRightInsert="RightInsert";
		public const string csRole="Role";
		public const string csRoleFind="RoleFind";
		public const string csRoleInsert="RoleInsert";
		public const string csRightObjectID="RightObjectID";
		public const string csRightTypeID="RightTypeID";
		public const string csRoleProperty="RoleProperty";
		public const string csRolePropertyFind="RolePropertyFind";
		public const string csRecordCount="RecordCount";
		public const string csRolePropertyInsert="RolePropertyInsert";
		/// <summary>
		/// Session is the one group in this block with a Delete name besides Find and Insert,
		/// matching csEntityDelete earlier.
		/// </summary>
		public const string csSessionInsert="SessionInsert";
		public const string csSession="Session";
		public const string csSessionFind="SessionFind";
		public const string csSessions="Sessions";
		public const string csSessionDelete="SessionDelete";
		public const string csLog="Log";
		public const string csDataformID="DataformID";
		public const string csTabPageID="TabPageID";
		public const string csDataFormTypeID="DataFormTypeID";
		public const string csActive="Active";
		public const string csLeft="Left";
		public const string csTop="Top";
		public const string csHeight="Height";
		public const string csWidth="Width";
		public const string cstext="Text";
		public const string csTabpageInsert="TabpageInsert";
		public const string csDataformInsert="DataformInsert";
		public const string csViewInsert="ViewInsert";

		public const string csDemoCube="Position";

		/// <summary>
		/// Ends with a backslash, so appending a file name directly, as csPath + name, gives a full
		/// path without adding a separator.
		/// </summary>
		public const string csPath=@"D:\Claudia\Claudia\Client\Release\Picture\";
		/// <summary>
		/// Descriptive sentences, one per command, that share their names with MenuItems members,
		/// for example csNewProject and MenuItems.NewProject. Only the naming links them; nothing
		/// in this class connects the two.
		/// </summary>
		public const string csNewProject="Open new project where you can store data and charts";
		public const string csOpenProject="Open already existing projects where you have stored data and charts";
		public const string csConnectServer="Connect to server so that you can browse data and analyze data";
		public const string csDisconnectServer="Disconnect server";
		public const string csCloseProject="Close project";
		public const string csSaveProject="Save project so that you can store data and charts and analyze them later";
		public const string csPrintDataItem="Print data and chart";
		public const string csExitApp="Shut down application";
		public const string csViewSlicerNavigator="Using the slicer navigator you may select members easily making it convenient to slice the query";
		public const string csViewChart="View chart";
		public const string csViewGrid="View grid";
		public const string csViewSlicerDimensions="View slicer dimensions so that you can see which members currently viewed and which members the query is sliced on";
		public const string csViewMDXEditor="View the MDX Editor so that you can type your own queries, create named sets and calculated members";
		public const string csViewIntelliMath="View IntelliMath so that you can compute common numbers such as averages, standard deviation and more";
		public const string csViewToolbar="View toolbar";
		public const string csCreateCalcMember="Create calculated members so that you can compute, for example, the sum or ratio of two members";
		public const string csCreateNamedSet="Create named set which simply is a collection of members that you want to store because you view them often";
		public const string csSelectChildren="Select the children of a specified member";
		public const string csSelectAllChildren="Select all children of a specified member";
		public const string csSelectNeighboringMembers="Select members that exist at the same level and have the same parent as the specified member";
		public const string csSelectAllNeighboringMembers="Select members that exist at the same level as the specified member";
		public const string csExportToTHMLTable="Export data formatted as a HTML-table";
		public const string csExportToExcel="Export data to Excel";
		public const string csExportToTextFile="Export data to textfile";
		public const string csAddSheet="Add sheet";
		public const string csMoveSheet="Move sheet";
		public const string csDeleteSheet="Delete sheet";
		public const string csRenameSheet="Rename sheet";
		public const string csFormatting="Format data";
		public const string csCondFormatting="The format of data depends on the value of the data";
		public const string csConnectReportToFormat="Connect data to the name of the conditional formatting item you have created earlier";
		public const string csShowNext10="Show next 10 members in chart if it contains many members";
		public const string csShowFormer10="Show former 10 members in chart if it contains many members";
		public const string csAreaChart="Change chart type to area chart";
		public const string csLineChart="Change chart type to line chart";
		public const string csBarChart="Change chart type to  bar chart";
		public const string csPieChart="Change chart type to pie chart";
		public const string csShowSelectionInChart="Show data in chart that you have selected in spreadsheet";
		public const string csReverseAxisInChart="Reverse axes in chart";
		public const string csDrillDown="Drill down in data viewing more detailed data";
		public const string csDrillUp="Drill up in data viewing less detailed data";
		public const string csRetrieveData="Retrieve data from cube for viewing in spreadsheet";
		public const string csShowBarChartInGrid="Show bar chart in grid making it easy to get an overview of the data";
		public const string csShowPercentageFigures="Show the percentage of each dataitem in grid contrasted to the total of all dataitems selected";
		public const string csFilterData="Filter the data in spreadsheet. For example, only view the top 10 ten members or members whose value lie within in a specified interval";
		public const string csSortData="Sort data";
		public const string csExpand="When drilling down, you keep already existing members";
		public const string csDrill="When drilling down, already existing members are deleted";
		public const string csKeepExpandedMembers="This makes the spreadsheet remember the expanded members so that when drilling down on a specified member children of that member are also drilled down on";
		public const string csSwitchDimensions="Switch dimensions in layout manager";
		public const string csBrowseMembers="Browse members without selecting them to be viewed in grid";
		public const string csShowOnlyLastDimension="Show only last dimension in spreadsheet which is advisable when you have placed many dimensions in layoutmanager";
		public const string csSupressZerosInCols="Do or do not show empty columns in spreadsheet";
		public const string csSupressZerosInRow="Do or do not show empty rows in spreadsheet";
		public const string csAutoExecute="Get new data when mousepointer enters spreadsheet";
		public const string csAdd="Add two members";
		public const string csSubtract="Subtract two members";
		public const string csMultiply="Multiply two members";
		public const string csDivide="Divide two members";
		public const string csDeleteSessionCalcMember="Delete calculated member";
		public const string csDrillThrough="Drill through to undderlying data";
		public const string csKeepSelMembers="Keep those members that are selected in the grid";
		public const string csRemoveSelMembers="Remove those members that are selected in the grid";
		public const string csSaveChartToImage="Save chart to image format that you specify";
		public const string csChart3DEffects="Create 3-dimensional effects for chart";
		public const string csCreateLocalCube="Create local cube that is stored as a ordinary files. These local cubes are portable, which means that you can, for example, mail them to another person";
		public const string csTimeBasedCalc="Time-based calculations where you can, for example, compute growth rates and the difference between periods";
		public const string csUndo="Undo actions which you have taken";
		public const string csRedo="Redo actions which you have taken";
		public const string csOptions="Options for application";
		public const string csChartOptions="Options for chart";
		public const string csSelectEntireSheet="Selects all data in spreadsheet";
		/// <summary>
		/// A file name and a folder name kept apart. Path.Combine(csAppSettingsDir,
		/// csAppSettingsDoc) would give Misc\appSettings.xml on Windows.
		/// </summary>
		public const string csAppSettingsDoc="appSettings.xml";
		public const string csAppSettingsDir="Misc";
		public const string csPrintPreview="Print preview";
		public const string csExplore="Explore the dimensions of a cube";
		/// <summary>
		/// The only member in this class without the cs prefix. It holds a full help paragraph
		/// rather than a one-line tip.
		/// </summary>
		public const string AddServerHelp="To retrieve data from a cube, you must first add an OLAP server to a current project. To add an OLAP server, you specify the name of the computer where the OLAP server is installed. For example, if the OLAP server is installed on your local computer, you type localhost which is the name of your local computer.";

		/// <summary>
		/// Its csUserID has the same name and text as the outer Constant.csUserID. Callers reach it
		/// as Constant.Login.csUserID, so the two can be changed independently.
		/// </summary>
		public class Login{			
			public const string csUserID="UserID";
		}

		/// <summary>
		/// Can sit beside the outer const csXML because the names differ. Its csErrCode is reached
		/// as Constant.XML.csErrCode.
		/// </summary>
		public class XML{
			public const string csErrCode="ErrCode";
		}

		public class Misc{
		}

		/// <summary>
		/// Numbers run downward from Cube=4 to Member=0, the reverse of OLAPObject and NodeType,
		/// where Server is 0 and Member is higher. Comparisons by int therefore read the other way:
		/// here Level (1) is less than Dimension (3). A raw cast between the enums also mismatches,
		/// since (OLAPObject)1 is Database, not Level.
		/// </summary>
		public enum ADOMDObject{
			Cube=4,
			Dimension=3,
			Hierarchy=2,
			Level=1,
			Member=0
		}

		/// <summary>
		/// All=2 is a value of its own, not a combination of the others. There is no [Flags]
		/// attribute, and Slicer|Other gives 0|1 = 1, which is just Other.
		/// </summary>
		public enum BrowserType
		{
			Slicer=0,
			Other=1,
			All=2
		}

		public enum BrowserWindow{
			ObjectBrowser=0,
			MemberBrowser=1
		}

		public enum ButtonParent{
			LeftPanel=0,
			RightPanel=1,
			MiddlePanel=2,
			BottomPanel=3
		}

		/// <summary>
		/// None is the last value (3), not zero, so default(ButtonType) is Row rather than None.
		/// DataBrowserAction and FormulaHelpType below have the same shape, with defaults of Expand
		/// and FunctionBrowser.
		/// </summary>
		public enum ButtonType{
			Row=0,
			Column=1,
			Measure=2,
			None=3
		}

		/// <summary>
		/// Axis0AsSeries=0 and Axis1AsSeries=1 use the same axis numbering as DrillAxis and the
		/// first two members of GridArea.
		/// </summary>
		public enum ChartSeriesMode
		{
			Axis0AsSeries=0,
			Axis1AsSeries=1
		}

		/// <summary>
		/// Numbering starts at 1, so default(Content) is 0, which names no member. A newly created
		/// field of this type holds that unnamed value until it is set.
		/// </summary>
		public enum Content
		{
			Formula=1,
			Grid=2,
			MemberProperty=3,
			OLAPChart=4,
			OLAPGrid=5
		}

		/// <summary>
		/// Values run from 0 to 14 without gaps, with None at 7 in the middle. Appending a new
		/// member at 15 leaves the existing numbers unchanged.
		/// </summary>
		public enum ContextMenuObject
		{
			ServerBrowser=0,
			SlicerTreeView=1,
			Spreadsheet=2,
			Chart=3,
			DataItem=4,
			All=5,
			LayoutManager=6,
			None=7,
			Tab=8,
			Separator=9,
			ChartSeparator=10,
			SpreadSheetSeparator=11,
			Presentation=12,
			CalculatedMember=13,
			ExplorerGrid=14

		}
	
		public enum ContextMenuType
		{
			CubeEnumerator=0,
			DimensionEnumerator=1,
			Functionality=2
		}


		/// <summary>
		/// The first three members match MenuItems.CopyAsTabSep (146), CopyAsCommaSep (147) and
		/// CopyAsHTMLTable (148) in meaning but not in number, so moving between them has to go by
		/// name. XML (3) has no matching copy entry in MenuItems.
		/// </summary>
		public enum CopyAs
		{
			TabSeparated=0,
			CommaSeparated=1,
			HTMLTable=2,
			XML=3
		}

		public enum DataBrowserAction
		{
			Expand=0,
			Contract=1,
			None=2
		}

		public enum DataSource
		{
			LayoutManager=0,
			MDXQuery=1
		}

		public enum DimensionButtonAction{
			HideAll=0,
			HideAllButCurrentForm=1
		}

		public enum DisplayMode
		{
			DataItem=0,
			SpreadSheet=1
		}

		public enum DisplayModeInExplorer
		{
			ShowMembers=0,
			ShowLevels=1,
			ShowMDX=2
		}

		public enum DrillAxis
		{
			Axis0=0,
			Axis1=1
		}

		public enum DrillSource
		{
			OLAPGrid=0,
			OLAPChart=1
		}

		public enum DrillStyle
		{
			Flat=0,
			Hierarchical=1
		}

		/// <summary>
		/// Its one member, FailedToConnectToServer=0, is also default(Exceptions).
		/// </summary>
		public enum Exceptions
		{
			FailedToConnectToServer=0
		}

		/// <summary>
		/// OLAPConstants.FilterMode lists the same filter kinds with other numbers and puts None
		/// last at 9. Filter.TopCount is 1 but FilterMode.TopCount is 3, so an int cast from one to
		/// the other selects a different filter.
		/// </summary>
		public enum Filter{
			None=0,
			TopCount=1,
			BottomCount=2,
			TopSum=3,
			BottomSum=4,
			TopPercent=5,
			BottomPercent=6,
			Above=7,
			Below=8,
			Between=9

		}

		public enum FindOrReplace
		{
			Find=0,
			Replace=1
		}

		public enum FormulaHelpType
		{
			FunctionBrowser=0,
			Syntax=1,
			None=2
		}

		/// <summary>
		/// Axis0 and Axis1 come before Data, in the same order as OLAPConstants.Axis, where
		/// Column=0, Row=1 and Data=2.
		/// </summary>
		public enum GridArea{
			Axis0=0,
			Axis1=1,
			Data=2
		}

		public enum GridFillOption
		{
			Both=0,
			Headers=1,
			Rows=2
		}

		public enum InputFormType
		{
			Standard=0,
			CreateView=1,
			NewTab=2
		}

		public enum ItemType
		{
			Server=0,
			Sheet=1,
			DataItem=2,
			CalcMembers=3, 
			Series=4,
			Report=5
		}

		public enum MDXSource
		{
			OLAPGridSel=0,
			CellSet=1,
			MDXQuery=2
		}

		/// <summary>
		/// The plain arrows (0 to 3) and the jump arrows (6 to 9) keep the same Left, Right, Up,
		/// Down order. A jump arrow's value is therefore its plain arrow's value plus 6, for
		/// example UpJumpArrow 8 = UpArrow 2 + 6. MiddleRectangle and None sit between the two
		/// groups at 4 and 5.
		/// </summary>
		public enum MarkArrow
		{
			LeftArrow=0,
			RightArrow=1,
			UpArrow=2,
			DownArrow=3,
			MiddleRectangle=4,
			None=5,
			LeftJumpArrow=6,
			RightJumpArrow=7,
			UpJumpArrow=8,
			DownJumpArrow=9		
		}

		/// <summary>
		/// Members are in alphabetical order, which differs from MenuItems, where Add, Subtract,
		/// Multiply and Divide are 112 to 115. Subtracting 112 maps MenuItems.Multiply (114) to 2,
		/// which is Multiply here. The same step maps Subtract (113) to 1, which is Divide.
		/// </summary>
		public enum MathOperation{
			Add=0,
			Divide=1,
			Multiply=2,
			Subtract=3
		}
	
		public enum MatrixType
		{
			SingleValue=0,
			MultipleValue=1
		}

		/// <summary>
		/// Numbers rise from 0 to 191 with two gaps: nothing uses 66 to 69 or 130. Casting such an
		/// int, for example (MenuItems)130, still compiles and runs, but it yields an unnamed value
		/// for which Enum.IsDefined returns false.
		/// </summary>
		public enum MenuItems
		{
			NewProject=0,
			OpenProject=1,
			CloseProject=2,
			CloseAllProjects=3,
			SaveProject=4,
			SaveProjectAs=5,
			PublishReport=6,
			PageSetup=7,
			Print=8,
			Exit=9,
			/// <summary>
			/// Separator and the menu-title entries further down (Window 86, File 91, View 92, Help
			/// 93 and others) share one numbering with the commands. The enum therefore names both
			/// actions and menu structure.
			/// </summary>
			Separator=10,
			NewSpreadsheet=11,
			NewChart=12,
			NewFormula=13,
			BrowseCube=14,
			Expand=15,
			ExpandAll=16,
			Contract=17,
			ContractAll=18,
			CreateCalculatedMember=19,
			Refresh=20,
			RetrieveData=21,
			ConvertToChart=22,
			ConvertToFormula=23,
			ConvertToSpreadSheet=24,
			Drill=25,
			SortAscending=26,
			SortDescending=27,
			KeepExpandedMembers=28,
			DrawBarChartInActiveCell=29,
			DrawNoBarChart=30,
			ShowSpreadSheet=31,
			ShowChart=32,
			ShowSelectionInChart=33,
			SelectChildren=34,
			SelectCurrentLevel=35,
			SelectDescendants=36,
			SelectSiblings=37,
			BrowserMode=38,
			SelectionMode=39,			
			CreateNamedSet=40,
			DrillDown=41,
			WriteBack=42,
			AreaChart=43,
			LineChart=44,
			PieChart=45,
			BarChart=46,
			GoForward=47,
			GoBack=48,
			EnumeratorItem=49,
			Undo=50,
			Redo=51,
			DeleteActiveWindow=52,
			DeleteFormulaLink=53,
			Edit=54,
			BrowsersWindow=55,
			ToolBoxWindow=56,
			PropertiesWindow=57,
			LayoutManager=58,
			SlicerNavigator=59,
			LargeToolbarButtons=60,
			SmallToolbarButtons=61,
			Tools=62,
			ConnectToOLAPServer=63,
			ConnectToLocalCube=64,
			ReverseChart=65,
			NewCalculatedMember=70,
			SearchMember=71,
			NewFormulaLink=72,
			IntelliMath=73,
			IntelliChart=74,
			ExportToExcel=75,
			ExportToTextFile=76,
			ExportAsHtmlTable=77,
			RefreshData=78,
			SortData=79,
			FilterData=80,
			ExecuteFormula=81,
			ArrangeHorizontal=82,
			ArrangeVertical=83,
			ArrangeCascade=84,
			Contents=85,
			Window=86,
			Custom=87,
			Formula=88,
			Chart=89,
			Data=90,
			File=91,
			View=92,
			Help=93,
			FindMember=94,
			Cut=95,
			Copy=96,
			Paste=97,
			Delete=98,
			SelectAll=99,
			ChartOptions=100,
			AppOptions=101,
			SlicerDimensions=102,
			ShowBarChartInGrid=103,
			SuppressZerosInColumns=104,
			SuppressZerosInRows=105,
			SwitchDimensionsInLayoutmanager=106,
			FindTuple=107,
			Formatting=108,
			DrillThrough=109,
			ShowToolbar=110,
			ShowProperties=111,
			Add=112,
			Subtract=113,
			Multiply=114,
			Divide=115,
			ShowOnlyLastDimension=116,
			AddSheet=117,
			DeleteSheet=118,
			MoveSheet=119,
			RenameSheet=120,
			CreateFormulaLink=121,
			BrowseMembers=122,
			MDXEditor=123,
			CondFormatting=124,
			ConnectReportToCondFormatting=125,
			EnumeratorCubes=126,
			EnumeratorDimensions=127,
			ShowSlicerDimensions=128,
			ShowPercentageInBarChart=129,
			SelectAllChildren=131,
			SelectMembersInCurrentLevel=132,
			SelectAllMembersInCurrentLevel=133,
			AddServer=134,
			AutoExecute=135,
			MinimizeDataItem=136,
			MaximizeDataItem=137,
			DeleteDataItem=138,
			RestoreDataItem=139,
			SynchronizeChartAndGrid=140,
			DrillUp=141,
			MoveBack=142,
			MoveForward=143,
			DisconnectServer=144,
			DeleteCalcSessionMember=145,
			CopyAsTabSep=146,
			CopyAsCommaSep=147,
			CopyAsHTMLTable=148,
			KeepSelMembers=149,
			RemoveSelMembers=150,
			SaveChartToImage=151,
			Chart3DEffects=152,
			CreateLocalCube=153,
			TimeBasedCalc=154,
			EnumeratorToolBars=155,
			Options=156,
			SelectEntireSheet=157,
			NewPresentationObject=158,
			NewPresentationFormat=159,
			DesignView=160,
			PresentationView=161,
			ShowTitleBar=162,
			NewXMLReport=163,
			NewXMLTemplate=164,
			DeleteXMLTemplate=165,
			ShowSlicerMemberAsText=166,
			ShowSlicerMemberAsTree=167,
			CellProperties=168,
			PrintPreview=169,
			ShowSlicerExplorerOnly=170,
			Explore=171,
			DeleteFormula=172,
			EditFormula=173,
			InsertFormula=174,
			ShowMembersInExplorer=175,
			ShowLevelsInExplorer=176,
			NewFormulaInReport=177,
			EditFormulaInReport=178,
			DeleteFormulaInReport=179,
			NewFormulaCategory=180,
			DeleteFormulaCategory=181,
			EditFormulaCategory=182,
			ShowMDXInExplorer=183,
			ChartSortingAndFiltering=184,
			IntelliStat=185,
			Report=186,
			WindowMenuItem=187,
			NewReport=188,
			ShowAllCols=189,
			EnterShowInAccess = 190,
			GroupReports=191
		}

		public enum NodeSource{
			Database=0,
			User=1,
			Claudia=2
		}

		/// <summary>
		/// The first seven members have the same names and values (0 to 6) as OLAPObject, so an int
		/// cast between the two keeps those names. The enums diverge after Member: 7 is Folder here
		/// and Measure in OLAPObject.
		/// </summary>
		public enum NodeType{
			Server=0,
			Database=1,
			Cube=2,
			Dimension=3,
			Hierarchy=4,
			Level=5,
			Member=6,
			Folder=7,
			Project=8,
			PlaceHolder=9,
			Structure=10,
			Tab=11,
			Grid=12,
			Chart=13,
			CalculatedMember=14,
			MDXFunction=15,
			Action=16,
			Help=17,
			Presentation=18,
			NamedSet=19,
			MDX=20,
			MDXFunctionSyntax=21,
			SearchResult=22
		}

		public enum OLAPObject{
			Server =0,
			Database=1,
			Cube=2,
			Dimension=3,
			Hierarchy=4,
			Level=5,
			Member=6, 
			Measure=7
		}

		/// <summary>
		/// ASC=0 and DESC=1 match OLAPConstants.SortDirection, which adds BASC, BDESC and NONE from
		/// 2 upward.
		/// </summary>
		public enum OrderDirection
		{
			ASC=0,
			DESC=1
		}

		/// <summary>
		/// Member names mirror the strings csAfter, csBefore and csChild. For example,
		/// PasteOptions.Before.ToString() returns "Before", which equals csBefore.
		/// </summary>
		public enum PasteOptions
		{
			After=0,
			Before=1,
			Child=2
		}

		public enum PersistAs
		{
			Attribute=0,
			Node=1
		}

		public enum PlaceHolderLocation
		{
			Lower=0,
			Upper=1,
			None=2
		}

		/// <summary>
		/// As in Content, numbering starts at 1 and None is 5, so default(PresentationEffect) is
		/// the unnamed 0 rather than None.
		/// </summary>
		public enum PresentationEffect
		{
			LeftToRight=1,
			RightToLeft=2,
			TopToBottom=3,
			BottomToTop=4,
			None=5
		}

		public enum RectangleState{
			None=0,
			PressedDown=1,
			Raised=2
		}

		public enum SearchDirection
		{
			Left=0,
			Right=1,
			None=2
		}

		/// <summary>
		/// Member names are upper-case. Enum.Parse, which matches case-sensitively by default,
		/// accepts "LEFT" but rejects "Left", the spelling used by SearchDirection.
		/// </summary>
		public enum SearchMode
		{
			LEFT=0,
			RIGHT=1,
			INSTR=2
		}

		public enum ShowMenuItem{
			Always=0,
			AlwaysInCurrentProject=1,
			OnlyWhenDataItemIsSelected=2,
			Custom=3,
			OnlyWhenDataIsFetched=4,
			OnlyWhenDataIsFetchedInChart=5,
			OnlyInDesignView=6
		}
		
		public enum ShowMode
		{
			Automatic=0,
			Custom=1
		}

		/// <summary>
		/// Numbers start at 1, as in Content, so 0 is not a tab type and default(TabType) names no
		/// member.
		/// </summary>
		public enum TabType
		{
			Analysis=1,
			Presentation=2
		}

		public enum TileMode
		{
			Vertical=0,
			Horizontal=1
		}

		/// <summary>
		/// Most names repeat MenuItems members under different numbers: File is 0 here and 91
		/// there, and Edit is 1 here and 54 there. Only Browser has no counterpart in MenuItems.
		/// </summary>
		public enum ToolBar{
			File=0,
			Edit=1,
			View=2,
			Tools=3,
			Data=4,
			Formula=5,
			Custom=6,
			Window=7,
			Help=8,
			Browser=9,
			LayoutManager=10
		}

		/// <summary>
		/// Inside Constant and its nested types, the simple name Type refers to this enum, not
		/// System.Type, even with using System in place. Code here that needs the reflection type
		/// has to write System.Type.
		/// </summary>
		public enum Type{
			Dimension=0,
			Level=1
		}

		public enum ValidationMode
		{
			All=0,
			AllButParenthesis=1
		}

		public enum ViewMode{
			AllVisible=0,
			OnlyActiveForm=1
		}

		public enum ViewType
		{
			Layout=0,
			PropertyGrid=1
		}

		/// <summary>
		/// A separate enum from ViewType above, which holds Layout and PropertyGrid. The enum
		/// prefix is part of the name, which lets both exist side by side in Constant.
		/// </summary>
		public enum enumViewType{
			Text=0,
			TrueOrFalse=1,
			List=2,
			None=3,
			TextWithButton=4
		}
		
	}
}
