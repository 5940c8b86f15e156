Option Strict Off
Option Explicit On

''' <summary>
''' Print settings a window fills before it opens the print options window.
''' </summary>
Module Module1

    Public Structure PrintSettings
        ''' <summary>
        ''' The selected cell range of the grid to print, anchor to lead.
        ''' </summary>
        Public ColStart As Integer
        Public ColEnd As Integer
        Public RowStart As Integer
        Public RowEnd As Integer
        ''' <summary>
        ''' Page header in the grid's print markup.
        ''' </summary>
        Public Header As String
    End Structure

    Public pi As PrintSettings

End Module
