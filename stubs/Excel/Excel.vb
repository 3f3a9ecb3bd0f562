' Stand-in for Microsoft Excel's interop assembly: there is no Excel or COM here. It opens no
' workbook and runs no macro; it only checks that the workbook file exists and writes each macro
' call to standard output.
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public Function Run(ByVal macro As Object, ByVal ParamArray args() As Object) As Object
            Console.WriteLine("Excel.Run " & String.Join(" ", New Object() {macro}.Concat(args)))
            Return Nothing
        End Function
    End Class

    Public Class Workbooks
        Public Function Open(ByVal ruta As String) As Workbook
            If Not IO.File.Exists(ruta) Then Throw New IO.FileNotFoundException("No se encuentra el libro.", ruta)
            Return New Workbook
        End Function
    End Class

    Public Class Workbook
    End Class

End Namespace
