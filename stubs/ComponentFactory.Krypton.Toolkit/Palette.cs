// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): look settings, which are only stored.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>
    /// Enums and a lazily built tree of PaletteState objects only hold the look values callers
    /// assign. Nothing reads them to draw.
    /// </summary>
    public enum PaletteRelativeAlign { Inherit = -1, Near, Center, Far }
    public enum PaletteRelativeEdgeAlign { Inherit = -1, Near, Far }
    [System.Flags] public enum PaletteDrawBorders { Top = 1, Bottom = 2, Left = 4, Right = 8, BottomLeftRight = 14, All = 15 }
    public enum PaletteMode { ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum PaletteModeManager { Office2007Blue, Office2010Black, Custom }
    public enum RendererMode { Office2010 }
    public enum LabelStyle { NormalControl, TitlePanel, ToolTip, SuperTip }
    public enum HeaderStyle { Secondary, DockInactive, Form, WindowsXPCommand, Custom1 }
    public enum PaletteBackStyle { PanelClient, PanelAlternate, PanelStandalone, ControlClient, ControlAlternate, GridBackgroundList, GridBackgroundSheet, GridHeaderRowSheet, GroupPanelBreadCrumb, InputControlStandalone }
    public enum PaletteButtonStyle { Standalone, Cluster, PanelClient }
    public enum ButtonStyle { ButtonSpec }
    public enum PaletteButtonSpecStyle { Context, ArrowUp, ArrowDown, ArrowLeft, ArrowRight, FormClose, PinHorizontal, PinVertical, WorkspaceRestore }
    public enum HeaderLocation { PrimaryHeader, SecondaryHeader }
    public enum ButtonEnabled { Container, True, False }
    /// <summary>
    /// Krypton's InheritBool also has an Inherit member. Here the zero default of an unset property
    /// is True.
    /// </summary>
    public enum InheritBool { True, False }
    public enum VisualOrientation { Left, Right }
    public enum PaletteRectangleAlign { Local, Form }
    public enum PaletteColorStyle { Linear, LinearVertical, LinearLeftAndRight, Dashed, GlassCheckedFull, RaisedForm }
    public enum PaletteTextTrim { EllipsisWord }
    public enum PaletteImageStyle { TopLeft, TileFlipXY }
    public enum KryptonLinkBehavior { NeverUnderline }
    public enum DataGridViewStyle { Mixed }

    public class PaletteState
    {
        PaletteState _content, _shortText, _longText, _border, _back, _image, _header, _headerPrimary, _headerSecondary, _headerRow, _headerColumn, _background, _comboBox;
        static PaletteState S(ref PaletteState s) => s ?? (s = new PaletteState());
        public PaletteState Content => S(ref _content);
        public PaletteState ShortText => S(ref _shortText);
        public PaletteState LongText => S(ref _longText);
        public PaletteState Border => S(ref _border);
        public PaletteState Back => S(ref _back);
        public PaletteState Image => S(ref _image);
        public PaletteState Header => S(ref _header);
        public PaletteState HeaderPrimary => S(ref _headerPrimary);
        public PaletteState HeaderSecondary => S(ref _headerSecondary);
        public PaletteState HeaderRow => S(ref _headerRow);
        public PaletteState HeaderColumn => S(ref _headerColumn);
        public PaletteState Background => S(ref _background);
        public PaletteState ComboBox => S(ref _comboBox);
        public Font Font { get; set; }
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public Color TextColor { get; set; }
        public float ColorAngle { get; set; }
        public PaletteColorStyle ColorStyle { get; set; }
        public PaletteRectangleAlign ColorAlign { get; set; }
        public PaletteRectangleAlign ImageAlign { get; set; }
        public PaletteRelativeAlign TextH { get; set; }
        public PaletteRelativeAlign TextV { get; set; }
        public PaletteRelativeAlign ImageH { get; set; }
        public PaletteRelativeAlign ImageV { get; set; }
        public PaletteRelativeAlign MultiLineH { get; set; }
        public InheritBool MultiLine { get; set; }
        public InheritBool Draw { get; set; }
        public InheritBool DrawFocus { get; set; }
        public InheritBool OverlayHeaders { get; set; }
        public PaletteTextTrim Trim { get; set; }
        public PaletteDrawBorders DrawBorders { get; set; }
        public int Rounding { get; set; }
        public Padding Padding { get; set; }
        public Padding ButtonPadding { get; set; }
        public Padding HeaderPadding { get; set; }
        public PaletteImageStyle ImageStyle { get; set; }
        public PaletteBackStyle BackStyle { get; set; }
    }
}
