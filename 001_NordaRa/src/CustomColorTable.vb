' Supplies fixed RGB colors for many of the tool strip elements that a ProfessionalColorTable
' describes, so an instance can be given to a ToolStripProfessionalRenderer; the other overrides
' return the base table's value unchanged. Several groups share one value, which makes the
' gradient they describe a flat color. It also adds properties, declared without Overrides, that
' forward to System.Drawing.SystemColors. CLS_ToolStripMenuItem reads Highlight and ControlText
' from these, and its background gradients from the tool strip entries.
Option Strict On
Option Explicit On

Public Class CustomColorTable
    Inherits System.Windows.Forms.ProfessionalColorTable

    ''' <summary>
    ''' Begin, end and middle of the checked-button gradient are the same color, so a checked button
    ''' is drawn flat; CheckBackground uses this value too.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(225, 230, 232)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(225, 230, 232)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(225, 230, 232)
        End Get
    End Property

    ''' <summary>
    ''' Returns the base table's value, so this entry behaves exactly as if it were not overridden.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedHighlight() As System.Drawing.Color
        Get
            Return MyBase.ButtonCheckedHighlight
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As System.Drawing.Color
        Get
            Return MyBase.ButtonCheckedHighlightBorder
        End Get
    End Property

    ''' <summary>
    ''' Pressed buttons keep the default border and highlight while their gradient, set below, is
    ''' replaced.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedBorder() As System.Drawing.Color
        Get
            Return MyBase.ButtonPressedBorder
        End Get
    End Property

    ''' <summary>
    ''' All three pressed-button stops are equal, which gives a flat fill.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(152, 181, 226)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(152, 181, 226)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(152, 181, 226)
        End Get
    End Property

    ''' <summary>
    ''' Hovered buttons get one flat color, the same value that MenuItemSelected returns.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(193, 210, 238)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(193, 210, 238)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(193, 210, 238)
        End Get
    End Property


    ''' <summary>
    ''' Matches the checked-button color, so a check background and a checked button look alike.
    ''' </summary>
    Public Overrides ReadOnly Property CheckBackground() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(225, 230, 232)
        End Get
    End Property

    ''' <summary>
    ''' The pressed and selected check backgrounds stay at the base values; only the plain check
    ''' background is customized.
    ''' </summary>
    Public Overrides ReadOnly Property CheckPressedBackground() As System.Drawing.Color
        Get
            Return MyBase.CheckPressedBackground
        End Get
    End Property

    ''' <summary>
    ''' Every override from here down to CheckSelectedBackground returns the base value.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedHighlight() As System.Drawing.Color
        Get
            Return MyBase.ButtonPressedHighlight
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As System.Drawing.Color
        Get
            Return MyBase.ButtonPressedHighlightBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedBorder() As System.Drawing.Color
        Get
            Return MyBase.ButtonSelectedBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlight() As System.Drawing.Color
        Get
            Return MyBase.ButtonSelectedHighlight
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As System.Drawing.Color
        Get
            Return MyBase.ButtonSelectedHighlightBorder
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground() As System.Drawing.Color
        Get
            Return MyBase.CheckSelectedBackground
        End Get
    End Property

    ''' <summary>
    ''' Dark grip dots keep the default, while the light dots are set to white, the same value as
    ''' SeparatorLight.
    ''' </summary>
    Public Overrides ReadOnly Property GripDark() As System.Drawing.Color
        Get
            Return MyBase.GripDark
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(255, 255, 255)
        End Get
    End Property

    ''' <summary>
    ''' The image margin gradient runs through three distinct stops, unlike the flat button
    ''' gradients.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(254, 254, 251)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(189, 189, 163)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(236, 231, 224)
        End Get
    End Property

    ''' <summary>
    ''' The revealed image margin has its own set of three distinct stops.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(247, 246, 239)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(230, 227, 210)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(242, 240, 228)
        End Get
    End Property

    ''' <summary>
    ''' MenuBorder outlines a whole drop-down, whereas MenuItemBorder outlines a single highlighted
    ''' item.
    ''' </summary>
    Public Overrides ReadOnly Property MenuBorder() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(138, 134, 122)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(49, 106, 197)
        End Get
    End Property

    ''' <summary>
    ''' The pressed gradient begins at the ToolStripDropDownBackground color, but its middle stays
    ''' at the base value, so custom end stops mix with the default middle.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(252, 252, 249)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(246, 244, 236)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As System.Drawing.Color
        Get
            Return MyBase.MenuItemPressedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' The solid selected-item color is customized, but both selected-item gradient stops keep
    ''' their base values.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(193, 210, 238)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As System.Drawing.Color
        Get
            Return MyBase.MenuItemSelectedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As System.Drawing.Color
        Get
            Return MyBase.MenuItemSelectedGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' This table defines the menu strip gradient with a begin and an end stop only.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(229, 229, 215)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(244, 242, 232)
        End Get
    End Property

    ''' <summary>
    ''' The overflow button uses three distinct stops.
    ''' </summary>
    Public Overrides ReadOnly Property OverflowButtonGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(243, 242, 240)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(146, 146, 118)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(226, 225, 219)
        End Get
    End Property

    ''' <summary>
    ''' The rafting container and status strip gradients all keep their base values.
    ''' </summary>
    Public Overrides ReadOnly Property RaftingContainerGradientBegin() As System.Drawing.Color
        Get
            Return MyBase.RaftingContainerGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd() As System.Drawing.Color
        Get
            Return MyBase.RaftingContainerGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Separators use a dark and a light line; the light one has the same value as GripLight.
    ''' </summary>
    Public Overrides ReadOnly Property SeparatorDark() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(197, 194, 184)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(255, 255, 255)
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientBegin() As System.Drawing.Color
        Get
            Return MyBase.StatusStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd() As System.Drawing.Color
        Get
            Return MyBase.StatusStripGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' Outline color for the whole tool strip.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(163, 163, 124)
        End Get
    End Property

    ''' <summary>
    ''' These stops equal ToolStripGradientBegin and ToolStripGradientEnd; CLS_ToolStripMenuItem
    ''' paints them left to right across the square behind each item's image.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(250, 249, 245)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(192, 192, 168)
        End Get
    End Property

    ''' <summary>
    ''' Same value as MenuItemPressedGradientBegin, so a pressed item starts at the drop-down
    ''' background color.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripDropDownBackground() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(252, 252, 249)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientBegin() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(250, 249, 245)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(192, 192, 168)
        End Get
    End Property

    ''' <summary>
    ''' The tool strip gradient adds a middle stop that the content panel pair does not have.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientMiddle() As System.Drawing.Color
        Get
            Return System.Drawing.Color.FromArgb(235, 231, 224)
        End Get
    End Property

    ''' <summary>
    ''' Left at the base values; CLS_ToolStripMenuItem fills a selected item with this pair, so that
    ''' fill follows the default table and not the fixed colors above.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As System.Drawing.Color
        Get
            Return MyBase.ToolStripPanelGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As System.Drawing.Color
        Get
            Return MyBase.ToolStripPanelGradientEnd
        End Get
    End Property

    ''' <summary>
    ''' From here on, each property is declared without Overrides and reads SystemColors on every
    ''' access, so it returns the current system color instead of a fixed one.
    ''' </summary>
    Public ReadOnly Property ActiveBorder() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ActiveBorder
        End Get
    End Property

    Public ReadOnly Property ActiveCaption() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ActiveCaption
        End Get
    End Property

    ''' <summary>
    ''' Meant as the text color on an ActiveCaption background.
    ''' </summary>
    Public ReadOnly Property ActiveCaptionText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ActiveCaptionText
        End Get
    End Property

    Public ReadOnly Property AppWorkspace() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.AppWorkspace
        End Get
    End Property

    ''' <summary>
    ''' ButtonFace, ButtonHighlight and ButtonShadow are the system colors for the face and 3D edges
    ''' of standard buttons.
    ''' </summary>
    Public ReadOnly Property ButtonFace() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ButtonFace
        End Get
    End Property

    Public ReadOnly Property ButtonHighlight() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ButtonHighlight
        End Get
    End Property

    Public ReadOnly Property ButtonShadow() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ButtonShadow
        End Get
    End Property

    ''' <summary>
    ''' Control and its four shades, from ControlDarkDark to ControlLightLight, mirror the system
    ''' colors for 3D controls.
    ''' </summary>
    Public ReadOnly Property Control() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Control
        End Get
    End Property

    Public ReadOnly Property ControlDark() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ControlDark
        End Get
    End Property

    Public ReadOnly Property ControlDarkDark() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ControlDarkDark
        End Get
    End Property

    Public ReadOnly Property ControlLight() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ControlLight
        End Get
    End Property

    Public ReadOnly Property ControlLightLight() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ControlLightLight
        End Get
    End Property

    ''' <summary>
    ''' CLS_ToolStripMenuItem draws its text with a SolidBrush of this color.
    ''' </summary>
    Public ReadOnly Property ControlText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ControlText
        End Get
    End Property

    Public ReadOnly Property Desktop() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Desktop
        End Get
    End Property

    Public ReadOnly Property GradientActiveCaption() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.GradientActiveCaption
        End Get
    End Property

    Public ReadOnly Property GradientInactiveCaption() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.GradientInactiveCaption
        End Get
    End Property

    Public ReadOnly Property GrayText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.GrayText
        End Get
    End Property

    ''' <summary>
    ''' CLS_ToolStripMenuItem outlines a selected item with a pen of this color.
    ''' </summary>
    Public ReadOnly Property Highlight() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Highlight
        End Get
    End Property

    ''' <summary>
    ''' The text color intended to sit on a Highlight background.
    ''' </summary>
    Public ReadOnly Property HighlightText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.HighlightText
        End Get
    End Property

    Public ReadOnly Property HotTrack() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.HotTrack
        End Get
    End Property

    Public ReadOnly Property InactiveBorder() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.InactiveBorder
        End Get
    End Property

    Public ReadOnly Property InactiveCaption() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.InactiveCaption
        End Get
    End Property

    Public ReadOnly Property InactiveCaptionText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.InactiveCaptionText
        End Get
    End Property

    ''' <summary>
    ''' Info and InfoText are the system tooltip background and text pair.
    ''' </summary>
    Public ReadOnly Property Info() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Info
        End Get
    End Property

    Public ReadOnly Property InfoText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.InfoText
        End Get
    End Property

    ''' <summary>
    ''' Menu, MenuBar, MenuHighlight and MenuText return the system menu colors, separate from the
    ''' fixed menu colors overridden above.
    ''' </summary>
    Public ReadOnly Property Menu() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Menu
        End Get
    End Property

    Public ReadOnly Property MenuBar() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.MenuBar
        End Get
    End Property

    Public ReadOnly Property MenuHighlight() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.MenuHighlight
        End Get
    End Property

    Public ReadOnly Property MenuText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.MenuText
        End Get
    End Property

    Public ReadOnly Property ScrollBar() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.ScrollBar
        End Get
    End Property

    ''' <summary>
    ''' Window, WindowFrame and WindowText close the set; none of them caches its value, so nothing
    ''' needs refreshing after the system colors change.
    ''' </summary>
    Public ReadOnly Property Window() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.Window
        End Get
    End Property

    Public ReadOnly Property WindowFrame() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.WindowFrame
        End Get
    End Property

    Public ReadOnly Property WindowText() As System.Drawing.Color
        Get
            Return System.Drawing.SystemColors.WindowText
        End Get
    End Property
End Class
