// Stand-in for the Infragistics WinForms suite: the enumerations this suite names.
namespace Infragistics.Excel
{
    /// <summary>
    /// Each enum here lists only the members named elsewhere in this program, in alphabetical
    /// order, so its numeric values need not match the library's; a value stored or cast as a
    /// number does not carry over between the two.
    /// </summary>
    public enum WorkbookPaletteMode { StandardPalette }
}
namespace Infragistics.UltraChart.Shared.Styles
{
    public enum AxisLabelLayoutBehaviors { Auto }
    public enum AxisTickStyle { Smart }
    public enum ChartType { ColumnChart, LineChart, PieChart, ScatterChart }
    public enum ColorModels { CustomLinear, CustomSkin }
    public enum GradientStyle { Horizontal }
    public enum LegendLocation { Bottom }
    public enum LineDrawStyle { Dot }
    public enum PaintElementType { None }
    public enum TextOrientation { Horizontal }
}
namespace Infragistics.Win
{
    public enum Alpha { Opaque, OutsideOpaque, Transparent, UseAlphaLevel }
    public enum BackHatchStyle { None }
    public enum ButtonDisplayStyle { Always, OnMouseEnter }
    public enum DefaultableBoolean { Default, False, True }
    public enum DropDownStyle { DropDown, DropDownList }
    public enum EmbeddableElementDisplayStyle { Office2007, StandardInsetBorder, WindowsVista }
    public enum GradientAlignment { Client, Container, Element, Form }
    public enum GradientStyle { BackwardDiagonal, DiagonalRight, DiagonalUp, ForwardDiagonal, ForwardInLargerRight, GlassTop37, GlassTop50, Horizontal, HorizontalBump, None, RadialPath, Rectangular, Vertical, VerticalBump, VerticalCenter, VerticalEtchedBump, VerticalWithGlassLeft50, VerticalWithGlassTop50, VisualStudio2008ToolBarGradient }
    public enum HAlign { Center, Left, Right }
    public enum HeaderStyle { WindowsXPCommand }
    public enum ImageBackgroundOrigin { BorderRegion, Front, MarginRegion, WithinBorders }
    public enum ImageBackgroundStyle { Centered, Stretched, Tiled }
    public enum ScaleImage { Never }
    public enum ShowInkButton { Never }
    public enum TextPlacement { BelowImage }
    public enum TextRenderingMode { ClearType, GDI, GDIPlus }
    public enum TextTrimming { EllipsisCharacter, None }
    public enum ToolTipDisplayStyle { BalloonTip, Office2007 }
    public enum ToolTipImage { Custom, Default, Error, Info, Warning }
    public enum UIElementBorderStyle { Dotted, Etched, InsetSoft, None, Raised, RaisedSoft, Rounded1, Solid }
    public enum UIElementButtonStyle { Borderless, Button3D, ButtonSoft, Flat, FlatBorderless, Office2003ToolbarButton, Office2010Button, WindowsVistaButton, WindowsXPButtonFlat, WindowsXPCommandButton }
    public enum VAlign { Bottom, Middle, Top }
}
namespace Infragistics.Win.FormattedLinkLabel
{
    public enum TreatValueAs { FormattedString, FormattedText }
    public enum UnderlineLink { Always, WhenHovered }
}
namespace Infragistics.Win.Misc
{
    public enum GroupBoxBorderStyle { Etched, None, Rectangle, RectangularSolid, Rounded, Rounded4, RoundedRaised, RoundedSoftCustom, RoundedSoftRaised, RoundedSolid }
    public enum GroupBoxHeaderPosition { Left }
    public enum GroupBoxViewStyle { Office2003, Office2007 }
}
namespace Infragistics.Win.UltraWinExplorerBar
{
    public enum GroupStyle { ControlContainer, ListView, SmallImagesWithText }
    public enum ItemDragStyle { None }
    public enum ItemHotTrackStyle { Glow, HighlightEntireItem, HighlightImage, Underline }
    public enum ItemStyle { Button, ImageAndText, Text, TextOnlyHorizontal }
    public enum ScrollbarStyle { Automatic, ShowWhenRequired }
    public enum UltraExplorerBarViewStyle { Outlook, OutlookNavigationPane, XP }
}
namespace Infragistics.Win.UltraWinGrid
{
    public enum AllowAddNew { No, Yes }
    public enum AllowColMoving { NotAllowed }
    public enum AllowColSwapping { NotAllowed }
    public enum AllowGroupMoving { NotAllowed }
    public enum AllowGroupSwapping { NotAllowed }
    /// <summary>
    /// Only Copy = 1 and CopyWithHeaders = 2 exist here, with no None and no Flags attribute,
    /// whereas the library's AllowMultiCellOperation is a flags enum with more options; nothing in
    /// this stub reads it.
    /// </summary>
    public enum AllowMultiCellOperation { Copy = 1, CopyWithHeaders = 2 }
    public enum AllowRowSummaries { False }
    public enum AutoFitStyle { ResizeAllColumns }
    public enum CellClickAction { RowSelect }
    public enum CellDisplayStyle { FormattedText }
    public enum ColumnAutoSizeMode { AllRowsInBand, None }
    public enum ColumnSizingArea { HeadersOnly }
    public enum ColumnStyle { Image }
    public enum FilterClearButtonLocation { RowAndCell }
    public enum FilterEvaluationTrigger { OnCellValueChange }
    public enum FilterOperatorDefaultValue { Like }
    public enum FilterOperatorLocation { WithOperand }
    public enum FilterUIType { FilterRow }
    public enum FixedRowIndicator { None }
    public enum HeaderClickAction { Select, SortMulti, SortSingle }
    public enum MergedCellStyle { OnlyWhenSorted }
    public enum RefreshRow { ReloadData }
    public enum RowConnectorStyle { None }
    public enum RowFilterAction { AppearancesOnly, HideFilteredOutRows }
    public enum RowFilterMode { AllRowsInBand }
    public enum RowSizing { Fixed }
    public enum ScrollBounds { ScrollToFill }
    public enum ScrollStyle { Immediate }
    public enum SelectType { Extended, None }
    public enum SortComparisonType { CaseInsensitive }
    public enum TabNavigation { NextControl, NextControlOnLastCell }
    public enum ViewStyle { SingleBand }
    public enum ViewStyleBand { OutlookGroupBy }
}
namespace Infragistics.Win.UltraWinListView
{
    public enum ItemTipStyle { ShowWhenTruncated }
    public enum SelectionType { Extended, Single }
    public enum Sorting { Ascending }
    public enum UltraListViewStyle { Details }
}
namespace Infragistics.Win.UltraWinProgressBar
{
    public enum ProgressBarStyle { Continuous }
}
namespace Infragistics.Win.UltraWinScrollBar
{
    public enum ScrollBarViewStyle { VisualStudio2005 }
}
namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Automatic, Spring }
    public enum PanelStyle { Button, ProgressBar }
    public enum ViewStyle { Office2003 }
}
namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlAction { SelectNextTab }
    public enum UltraTabControlStyle { ButtonSquare, IE8, Office2007Ribbon, VisualStudio, WindowsVistaCalendar, Wizard }
    public enum ViewStyle { Office2003, Office2007 }
}
namespace Infragistics.Win.UltraWinTabs
{
    public enum TabLayoutStyle { MultiRowTabsPerRow, MultiRowTiles }
    public enum TabOrientation { LeftTop, RightTop, TopLeft }
    public enum TabScrollButtons { None }
    public enum TextOrientation { Horizontal }
}
namespace Infragistics.Win.UltraWinToolbars
{
    public enum DockedPosition { Bottom, Left, Right, Top }
    public enum GrabHandleStyle { Solid }
    public enum MenuAnimationStyle { Slide }
    public enum RuntimeCustomizationOptions { None }
    public enum ToolDisplayStyle { ImageAndText, ImageOnlyOnToolbars }
    public enum ToolOrientation { Horizontal }
    public enum ToolbarStyle { Office2007 }
    public enum ToolbarTransitionAreas { None }
}
namespace Infragistics.Win.UltraWinTree
{
    public enum NodeStyle { Standard }
    public enum SelectType { Extended, Single }
    public enum ShowExpansionIndicator { CheckOnExpand }
    public enum SortType { Ascending }
}
