' Stand-in for the FarPoint Spread cell types (general, text, number, currency, date-time,
' check box, combo box, button): each one turns a cell's value into the text shown and parses
' text typed or set into a value of its kind.

Namespace FarPoint.Win.Spread.CellType

    ''' <summary>What a column, row, cell or style can be given as its cell type.</summary>
    Public Interface ICellType
    End Interface

    ''' <summary>How a cell type is edited in the grid.</summary>
    Friend Enum EditKind
        TextBox
        ComboBox
        CheckBox
        Button
    End Enum

    Public MustInherit Class BaseCellType
        Implements ICellType, ICloneable

        ''' <summary>The text shown for a value.</summary>
        Friend Overridable Function Format(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            If TypeOf value Is DateTime Then
                Dim d As DateTime = DirectCast(value, DateTime)
                Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString, d.ToString)
            End If
            Return value.ToString
        End Function

        ''' <summary>The value for a text typed or set; Nothing for an empty text.</summary>
        Friend Overridable Function Parse(ByVal text As String) As Object
            If String.IsNullOrEmpty(text) Then Return Nothing
            Return text
        End Function

        Friend Overridable ReadOnly Property Kind As EditKind
            Get
                Return EditKind.TextBox
            End Get
        End Property

        ''' <summary>Default alignment when the cell has none: numbers to the right.</summary>
        Friend Overridable ReadOnly Property DefaultAlignment As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Left
            End Get
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    ''' <summary>Shows any value as it is (dates as dates) and keeps text as typed.</summary>
    Public Class GeneralCellType
        Inherits BaseCellType

        Public Property WordWrap As Boolean = True
        Public Property BackgroundImage As Picture
    End Class

    Public Class TextCellType
        Inherits BaseCellType

        Public Property MaxLength As Integer = 255
        Public Property CharacterCasing As CharacterCasing = CharacterCasing.Normal
        Friend Overrides Function Parse(ByVal text As String) As Object
            If text Is Nothing Then Return Nothing
            If MaxLength > 0 AndAlso text.Length > MaxLength Then text = text.Substring(0, MaxLength)
            Select Case CharacterCasing
                Case CharacterCasing.Upper : text = text.ToUpper
                Case CharacterCasing.Lower : text = text.ToLower
            End Select
            Return text
        End Function
    End Class

    ''' <summary>
    ''' A number shown with DecimalPlaces decimals and, with ShowSeparator, grouped thousands.
    ''' Typed text outside MinimumValue..MaximumValue is brought back into that range.
    ''' </summary>
    Public Class NumberCellType
        Inherits BaseCellType

        Public Property DecimalPlaces As Integer = 2
        Public Property Separator As String = ","
        Public Property ShowSeparator As Boolean
        Public Property FixedPoint As Boolean = True
        Public Property MaximumValue As Double = 99999999999999.0
        ''' <summary>
        ''' MinimumValue is a fixed private constant in this stub, whereas the NumberCellType of
        ''' FarPoint Spread exposes MinimumValue as a settable property, just as it does
        ''' MaximumValue.
        ''' </summary>
        Private Const MinimumValue As Double = -99999999999999.0

        Friend Overrides ReadOnly Property DefaultAlignment As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Right
            End Get
        End Property

        Protected Function NumberFormat() As NumberFormatInfo
            Dim nfi As NumberFormatInfo = DirectCast(CultureInfo.InvariantCulture.NumberFormat.Clone, NumberFormatInfo)
            nfi.NumberGroupSeparator = If(Separator, ",")
            Return nfi
        End Function

        Friend Function ToNumber(ByVal value As Object, ByRef number As Double) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return False
            If TypeOf value Is String Then
                Dim s As String = DirectCast(value, String).Trim
                If s = "" Then Return False
                Return Double.TryParse(s, NumberStyles.Any, NumberFormat, number) OrElse
                       Double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, number)
            End If
            If TypeOf value Is Boolean Then Return False
            Try
                number = Convert.ToDouble(value, CultureInfo.InvariantCulture)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Friend Overrides Function Format(ByVal value As Object) As String
            Dim d As Double
            If Not ToNumber(value, d) Then Return MyBase.Format(value)
            Dim places As Integer = Math.Max(0, Math.Min(15, DecimalPlaces))
            Dim fmt As String = If(ShowSeparator, "#,##0", "0")
            If places > 0 Then fmt &= "." & New String(If(FixedPoint, "0"c, "#"c), places)
            Return Decorate(d.ToString(fmt, NumberFormat))
        End Function

        Protected Overridable Function Decorate(ByVal text As String) As String
            Return text
        End Function

        ''' <summary>The number in the text, within range and rounded to DecimalPlaces; other text stays text.</summary>
        Friend Overrides Function Parse(ByVal text As String) As Object
            Dim d As Double
            If String.IsNullOrEmpty(text) OrElse text.Trim = "" Then Return Nothing
            If Not ToNumber(Undecorate(text), d) Then Return text
            If d > MaximumValue Then d = MaximumValue
            If d < MinimumValue Then d = MinimumValue
            Return Math.Round(d, Math.Max(0, Math.Min(15, DecimalPlaces)))
        End Function

        Protected Overridable Function Undecorate(ByVal text As String) As String
            Return text
        End Function
    End Class

    ''' <summary>A number shown with the currency symbol in front.</summary>
    Public Class CurrencyCellType
        Inherits NumberCellType

        Public Property CurrencySymbol As String = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol

        Protected Overrides Function Decorate(ByVal text As String) As String
            If String.IsNullOrEmpty(CurrencySymbol) Then Return text
            If text.StartsWith("-") Then Return "-" & CurrencySymbol & text.Substring(1)
            Return CurrencySymbol & text
        End Function

        Protected Overrides Function Undecorate(ByVal text As String) As String
            If String.IsNullOrEmpty(CurrencySymbol) Then Return text
            Return text.Replace(CurrencySymbol, "")
        End Function
    End Class

    ''' <summary>A date or time shown in the chosen format.</summary>
    Public Class DateTimeCellType
        Inherits BaseCellType

        Public Property DateTimeFormat As DateTimeFormat = DateTimeFormat.ShortDate
        Public Property UserDefinedFormat As String = ""

        Friend ReadOnly Property Pattern As String
            Get
                Dim dtf As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
                Select Case DateTimeFormat
                    Case DateTimeFormat.LongDate : Return dtf.LongDatePattern
                    Case DateTimeFormat.LongTime : Return dtf.LongTimePattern
                    Case DateTimeFormat.TimeOnly : Return dtf.ShortTimePattern
                    Case DateTimeFormat.TimeOfDay : Return "HH:mm:ss"
                    Case DateTimeFormat.UserDefined
                        Return If(String.IsNullOrEmpty(UserDefinedFormat), dtf.ShortDatePattern, UserDefinedFormat)
                    Case Else : Return dtf.ShortDatePattern
                End Select
            End Get
        End Property

        Friend Overrides Function Format(ByVal value As Object) As String
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime).ToString(Pattern)
            If TypeOf value Is TimeSpan Then Return (DateTime.Today + DirectCast(value, TimeSpan)).ToString(Pattern)
            If TypeOf value Is String Then
                Dim d As Object = Parse(DirectCast(value, String))
                If TypeOf d Is DateTime Then Return DirectCast(d, DateTime).ToString(Pattern)
            End If
            Return MyBase.Format(value)
        End Function

        Friend Overrides Function Parse(ByVal text As String) As Object
            If String.IsNullOrEmpty(text) OrElse text.Trim = "" Then Return Nothing
            Dim d As DateTime
            If DateTime.TryParseExact(text.Trim, Pattern, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            If DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            Return text
        End Function
    End Class

    ''' <summary>A calendar pick of a date; shows and parses like a date-time cell.</summary>
    Public Class CalendarCellType
        Inherits DateTimeCellType
    End Class

    ''' <summary>A check box: True or False, toggled by a click or the space bar.</summary>
    Public Class CheckBoxCellType
        Inherits BaseCellType

        Friend Overrides ReadOnly Property Kind As EditKind
            Get
                Return EditKind.CheckBox
            End Get
        End Property

        Friend Overrides ReadOnly Property DefaultAlignment As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Center
            End Get
        End Property

        Friend Shared Function IsChecked(ByVal value As Object) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return False
            If TypeOf value Is Boolean Then Return DirectCast(value, Boolean)
            Dim s As String = value.ToString.Trim
            Dim d As Double
            If Double.TryParse(s, d) Then Return d <> 0
            Return s.Equals("True", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' This stub always shows "True" or "False". The CheckBoxCellType of FarPoint Spread also
        ''' has TextTrue, TextFalse and ThreeState properties that change what is shown and which
        ''' values a cell can take, and this stub has none of them.
        ''' </summary>
        Friend Overrides Function Format(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return If(IsChecked(value), "True", "False")
        End Function

        Friend Overrides Function Parse(ByVal text As String) As Object
            If String.IsNullOrEmpty(text) Then Return Nothing
            Return IsChecked(text)
        End Function
    End Class

    ''' <summary>A drop-down list of Items; other text may be typed too, up to MaxLength.</summary>
    Public Class ComboBoxCellType
        Inherits BaseCellType

        Public Property Items As String() = New String() {}
        Public Property MaxLength As Integer

        Friend Overrides ReadOnly Property Kind As EditKind
            Get
                Return EditKind.ComboBox
            End Get
        End Property

        ''' <summary>
        ''' Any text is accepted here, whether or not it is in Items. This stub has no Editable
        ''' property; in the ComboBoxCellType of FarPoint Spread, that property decides whether text
        ''' outside the list may be typed.
        ''' </summary>
        Friend Overrides Function Parse(ByVal text As String) As Object
            If String.IsNullOrEmpty(text) Then Return Nothing
            If MaxLength > 0 AndAlso text.Length > MaxLength Then text = text.Substring(0, MaxLength)
            Return text
        End Function
    End Class

    ''' <summary>A push button showing the cell's value; a click raises ButtonClicked.</summary>
    Public Class ButtonCellType
        Inherits BaseCellType

        ''' <summary>
        ''' Only the button colour can be set in this stub. The ButtonCellType of FarPoint Spread
        ''' also has Text and TextDown properties for the button's caption, and this stub lacks
        ''' both.
        ''' </summary>
        Public Property ButtonColor As Color = SystemColors.Control

        Friend Overrides ReadOnly Property Kind As EditKind
            Get
                Return EditKind.Button
            End Get
        End Property

        Friend Overrides ReadOnly Property DefaultAlignment As CellHorizontalAlignment
            Get
                Return CellHorizontalAlignment.Center
            End Get
        End Property
    End Class

End Namespace
