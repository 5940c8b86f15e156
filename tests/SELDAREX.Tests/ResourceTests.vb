Imports System.Reflection

Public Class ResourceTests

    ' Every window of the program reads its images and icons from its own resources while
    ' InitializeComponent runs, so creating each one shows that none of them is missing.
    <Fact>
    Public Sub EveryFormCreatesWithItsResources()
        Dim failed As New List(Of String)
        For Each t As Type In Assembly.Load("SELDAREX").GetTypes()
            If Not GetType(Form).IsAssignableFrom(t) OrElse t.IsAbstract Then Continue For
            Try
                CType(Activator.CreateInstance(t, True), Form).Dispose()
            Catch ex As Exception
                failed.Add(t.Name & ": " & If(ex.InnerException, ex).ToString())
            End Try
        Next
        Assert.True(failed.Count = 0, String.Join(vbLf, failed))
    End Sub

End Class
