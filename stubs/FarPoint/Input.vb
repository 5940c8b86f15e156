' Stand-in for the FarPoint Input edit boxes (FpInteger, FpDouble, FpCurrency, FpText) and their
' borders: text boxes that take only what their kind allows and hold a typed Value kept within
' MinValue..MaxValue and shown with the given decimals.

Namespace FarPoint.Win.Input

    ''' <summary>A box's border: none (EmptyBorder) or a line of a colour (LineBorder).</summary>
    Public MustInherit Class BaseBorder
        Friend MustOverride ReadOnly Property Style As BorderStyle
    End Class

    Public Class EmptyBorder
        Inherits BaseBorder

        Friend Overrides ReadOnly Property Style As BorderStyle
            Get
                Return BorderStyle.None
            End Get
        End Property
    End Class

    Public Class LineBorder
        Inherits BaseBorder

        Public ReadOnly Property Color As Color

        Public Sub New(ByVal color As Color)
            _Color = color
        End Sub

        Friend Overrides ReadOnly Property Style As BorderStyle
            Get
                Return BorderStyle.FixedSingle
            End Get
        End Property
    End Class

    ''' <summary>What the edit boxes share: border, alignment, margins and where the caret goes on entry.</summary>
    Public MustInherit Class FpEditBase
        Inherits TextBox

        Private _border As BaseBorder

        Public Sub New()
            AutoSize = False
        End Sub

        Public Property Border As BaseBorder
            Get
                Return _border
            End Get
            Set(ByVal value As BaseBorder)
                _border = value
                BorderStyle = If(value Is Nothing, BorderStyle.Fixed3D, value.Style)
            End Set
        End Property

        Public Property AlignHorz As HorizontalAlignment
            Get
                Select Case TextAlign
                    Case Windows.Forms.HorizontalAlignment.Right : Return HorizontalAlignment.Right
                    Case Windows.Forms.HorizontalAlignment.Center : Return HorizontalAlignment.Center
                    Case Else : Return HorizontalAlignment.Left
                End Select
            End Get
            Set(ByVal value As HorizontalAlignment)
                Select Case value
                    Case HorizontalAlignment.Right, HorizontalAlignment.Far : TextAlign = Windows.Forms.HorizontalAlignment.Right
                    Case HorizontalAlignment.Center : TextAlign = Windows.Forms.HorizontalAlignment.Center
                    Case Else : TextAlign = Windows.Forms.HorizontalAlignment.Left
                End Select
            End Set
        End Property

        Public Property AutoHeight As Boolean
            Get
                Return AutoSize
            End Get
            Set(ByVal value As Boolean)
                AutoSize = value
            End Set
        End Property

        Public Property AllowClipboardKeys As Boolean = True
        ''' <summary>
        ''' ButtonMarginColor through InvalidColor are only stored in this stub, and nothing here
        ''' reads them, so they change neither where the text sits nor its colour, unlike the
        ''' FarPoint boxes, which use them when laying out and drawing.
        ''' </summary>
        Public Property ButtonMarginColor As Color
        Public Property ButtonWidth As Integer
        Public Property MarginTop As Integer
        Public Property MarginRight As Integer
        Public Property MarginLeft As Integer
        Public Property InvalidColor As Color
        Public Property EditModeCursorPosition As EditModeCursorPosition

        ''' <summary>Takes the focus; with selectAll, all the text is selected.</summary>
        Public Overloads Function Focus(ByVal selectAll As Boolean) As Boolean
            Dim ok As Boolean = Focus()
            If selectAll Then Me.SelectAll()
            Return ok
        End Function

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Select Case EditModeCursorPosition
                Case EditModeCursorPosition.End : SelectionStart = TextLength : SelectionLength = 0
                Case EditModeCursorPosition.FirstCharacter : SelectionStart = 0 : SelectionLength = 0
                Case EditModeCursorPosition.SelectAll, EditModeCursorPosition.AllSelected, EditModeCursorPosition.Select, EditModeCursorPosition.ContainsSelect
                    SelectAll()
            End Select
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If Not AllowClipboardKeys AndAlso (keyData = (Keys.Control Or Keys.C) OrElse keyData = (Keys.Control Or Keys.V) OrElse keyData = (Keys.Control Or Keys.X)) Then Return True
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

    ''' <summary>
    ''' A number box: it takes digits, a sign and (with decimals) the decimal separator, and its
    ''' Value is the Double shown, kept within MinValue..MaxValue.
    ''' </summary>
    Public Class FpDouble
        Inherits FpEditBase

        Public Property DecimalPlaces As Integer = 2
        Public Property DecimalSeparator As String = "."
        Public Property NumberGroupSeparator As String = ","
        Public Property FixedPoint As Boolean
        Public Property CurrencySymbol As String = ""
        Public Property MinValue As Double = -99999999999999.0
        Public Property MaxValue As Double = 99999999999999.0

        ''' <summary>The number shown; anything set that is not a number shows as 0.</summary>
        Public Property Value As Object
            Get
                Return Math.Round(Number, Places)
            End Get
            Set(ByVal value As Object)
                ShowNumber(ToDouble(value))
            End Set
        End Property

        Private ReadOnly Property Places As Integer
            Get
                Return Math.Max(0, Math.Min(15, DecimalPlaces))
            End Get
        End Property

        Private Function Nfi() As NumberFormatInfo
            Dim n As NumberFormatInfo = DirectCast(CultureInfo.InvariantCulture.NumberFormat.Clone, NumberFormatInfo)
            n.NumberDecimalSeparator = If(String.IsNullOrEmpty(DecimalSeparator), ".", DecimalSeparator)
            n.NumberGroupSeparator = If(NumberGroupSeparator, ",")
            Return n
        End Function

        ''' <summary>The number the text shows, kept within the box's range; 0 for no number.</summary>
        Private Function Number() As Double
            Dim t As String = Text
            If Not String.IsNullOrEmpty(CurrencySymbol) Then t = t.Replace(CurrencySymbol, "")
            Dim d As Double
            If Not Double.TryParse(t.Trim, NumberStyles.Any, Nfi, d) Then d = 0
            Return Math.Max(MinValue, Math.Min(MaxValue, d))
        End Function

        Private Function ToDouble(ByVal value As Object) As Double
            Dim d As Double
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            If TypeOf value Is String Then Return If(Double.TryParse(DirectCast(value, String), NumberStyles.Any, Nfi, d), d, 0)
            Try
                Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Catch ex As InvalidCastException
                Return 0
            End Try
        End Function

        Private Sub ShowNumber(ByVal d As Double)
            d = Math.Max(MinValue, Math.Min(MaxValue, d))
            Dim fmt As String = "0"
            If Places > 0 Then fmt &= "." & New String(If(FixedPoint, "0"c, "#"c), Places)
            Text = d.ToString(fmt, Nfi)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Return
            If e.KeyChar = "-"c AndAlso MinValue < 0 Then Return
            If Places > 0 AndAlso e.KeyChar.ToString = DecimalSeparator AndAlso Not Text.Contains(DecimalSeparator) Then Return
            e.Handled = True
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            ShowNumber(Number)
            MyBase.OnLeave(e)
        End Sub
    End Class

    ''' <summary>A number box for whole numbers; its Value is an Integer.</summary>
    Public Class FpInteger
        Inherits FpDouble

        Public Sub New()
            DecimalPlaces = 0
            MinValue = Integer.MinValue
            MaxValue = Integer.MaxValue
        End Sub

        Public Shadows Property Value As Object
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(ByVal value As Object)
                MyBase.Value = value
            End Set
        End Property
    End Class

    ''' <summary>A number box whose Value is a Decimal; the currency symbol may be typed or shown.</summary>
    Public Class FpCurrency
        Inherits FpDouble

        ''' <summary>
        ''' CurrencySymbol stays empty unless it is set, so this stub shows a plain number, while
        ''' the library's currency box shows a currency symbol by default.
        ''' </summary>
        Public Shadows Property Value As Object
            Get
                Return CDec(MyBase.Value)
            End Get
            Set(ByVal value As Object)
                MyBase.Value = value
            End Set
        End Property
    End Class

    ''' <summary>A text box with AutoCase (upper or lower case as typed).</summary>
    Public Class FpText
        Inherits FpEditBase

        Public Property AllowNull As Boolean

        Public Property AutoCase As AutoCase
            Get
                Return _autoCase
            End Get
            Set(ByVal value As AutoCase)
                _autoCase = value
                CharacterCasing = If(value = AutoCase.Upper OrElse value = AutoCase.UpperCase, CharacterCasing.Upper,
                                     If(value = AutoCase.Lower, CharacterCasing.Lower, CharacterCasing.Normal))
            End Set
        End Property
        Private _autoCase As AutoCase
    End Class

End Namespace
