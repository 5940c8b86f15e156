Option Strict Off
Option Explicit On

''' <summary>
''' The colour theme every window applies to its controls in its SetColor.
''' </summary>
Public Class clsCustColor

    ' Bars, panels and headings
    Public Shared ReadOnly ActionBar_BackColor As Color = Color.FromArgb(64, 64, 64)
    ''' <summary>
    ''' The same 31, 73, 125 blue is also Label_Heading_BackColor, ActionButton_BackColor and
    ''' DownloadButton_BackColor, but each is a separate field, so changing the shade means changing
    ''' all four.
    ''' </summary>
    Public Shared ReadOnly ActionHeaderBar_BackColor As Color = Color.FromArgb(31, 73, 125)
    Public Shared ReadOnly RegularPanel_BackColor As Color = Color.WhiteSmoke
    Public Shared ReadOnly MemberLimit_Panel_BackColor As Color = Color.WhiteSmoke
    Public Shared ReadOnly Download_PictureBox_BackColor As Color = Color.WhiteSmoke
    ''' <summary>
    ''' White heading text is set against the dark Label_Heading_BackColor below; change the two
    ''' together to keep headings readable.
    ''' </summary>
    Public Shared ReadOnly Label_Heading_ForeColor As Color = Color.White
    Public Shared ReadOnly Label_Heading_BackColor As Color = Color.FromArgb(31, 73, 125)

    ' Labels
    Public Shared ReadOnly Label_ForeColor As Color = Color.Black
    ''' <summary>
    ''' Transparent back colours here and in the group box entries let a Windows Forms label or box
    ''' show its parent's background, so the panel colours above decide what is seen behind them.
    ''' </summary>
    Public Shared ReadOnly Label_BackColor As Color = Color.Transparent
    Public Shared ReadOnly Para_Label_ForeColor As Color = Color.Black
    Public Shared ReadOnly Para_Label_BackColor As Color = Color.Transparent
    Public Shared ReadOnly Label_Download_ForeColor As Color = Color.Black
    Public Shared ReadOnly Label_Download_BackColor As Color = Color.Gainsboro
    Public Shared ReadOnly Label_MTM_ForeColor As Color = Color.Navy
    Public Shared ReadOnly Label_MTM_BackColor As Color = Color.Transparent
    Public Shared ReadOnly Label_MemLimit_ForeColor As Color = Color.Black
    Public Shared ReadOnly Label_MemLimit_BackColor As Color = Color.Transparent
    Public Shared ReadOnly Label_Res_MemLimit_ForeColor As Color = Color.Navy
    Public Shared ReadOnly Label_Res_MemLimit_BackColor As Color = Color.Transparent
    Public Shared ReadOnly Label_GroupBox_ForeColor As Color = Color.Black
    Public Shared ReadOnly Label_GroupBox_BackColor As Color = Color.Transparent
    ''' <summary>
    ''' This is only the starting colour for reply labels: UpdateFBStatus overwrites the fore colour
    ''' with dark green, blue or red on every status it shows, as happens in frmBatchEntry after its
    ''' SetColor.
    ''' </summary>
    Public Shared ReadOnly ReplyText_ForeColor As Color = Color.Black
    Public Shared ReadOnly ReplyText_BackColor As Color = Color.WhiteSmoke

    ' Input controls and group boxes
    Public Shared ReadOnly Text_ForeColor As Color = Color.Black
    Public Shared ReadOnly Text_BackColor As Color = Color.White
    Public Shared ReadOnly Text_ActionBar_ForeColor As Color = Color.Black
    Public Shared ReadOnly Text_ActionBar_BackColor As Color = Color.White
    ''' <summary>
    ''' The lower-case cmbBox_foreColor name is used as it stands; Visual Basic names are
    ''' case-insensitive, so callers may write it in either case.
    ''' </summary>
    Public Shared ReadOnly cmbBox_foreColor As Color = Color.Black
    Public Shared ReadOnly cmbBox_BackColor As Color = Color.White
    Public Shared ReadOnly GroupBox_ForeColor As Color = Color.Black
    Public Shared ReadOnly GroupBox_BackColor As Color = Color.Transparent
    Public Shared ReadOnly RadioButton_GroupBox_ForeColor As Color = Color.Black
    Public Shared ReadOnly RadioButton_GroupBox_BackColor As Color = Color.Transparent
    Public Shared ReadOnly ChkBox_GroupBox_ForeColor As Color = Color.Black
    Public Shared ReadOnly ChkBox_GroupBox_BackColor As Color = Color.Transparent

    ' Buttons
    Public Shared ReadOnly ActionButton_ForeColor As Color = Color.White
    ''' <summary>
    ''' frmBatchEntry's SetColor paints its Submit, Remove and Close buttons with this pair, white
    ''' on the dark blue.
    ''' </summary>
    Public Shared ReadOnly ActionButton_BackColor As Color = Color.FromArgb(31, 73, 125)
    Public Shared ReadOnly Reg_Button_ForeColor As Color = Color.Black
    Public Shared ReadOnly Reg_Button_BackColor As Color = Color.Gainsboro
    Public Shared ReadOnly DownloadButton_ForeColor As Color = Color.White
    Public Shared ReadOnly DownloadButton_BackColor As Color = Color.FromArgb(31, 73, 125)

    ' Link labels
    Public Shared ReadOnly Link_ForeColor As Color = Color.Blue
    Public Shared ReadOnly Link_BackColor As Color = Color.Transparent
    ''' <summary>
    ''' LinkColor, ActiveColor, VisitedLinkColor and DisabledLinkColor are the four states a Windows
    ''' Forms LinkLabel colours itself by; the red active colour shows only while a link is being
    ''' clicked.
    ''' </summary>
    Public Shared ReadOnly Link_LinkColor As Color = Color.Blue
    Public Shared ReadOnly Link_ActiveColor As Color = Color.Red
    Public Shared ReadOnly Link_VisitedLinkColor As Color = Color.Purple
    Public Shared ReadOnly Link_DisableLinkColor As Color = Color.Gray

    ''' <summary>
    ''' The grid look is the one Utility applies.
    ''' </summary>
    Public Shared Sub SetGridSkin(ByVal MainGrid As FarPoint.Win.Spread.FpSpread)
        ' Windows call this from their SetColor, frmBatchEntry among them, so grid styling has one
        ' place to change, in Utility.
        Utility.SetGridSkin(MainGrid)
    End Sub

End Class
