' Stand-in for Vintasoft.Twain, the component that drives a TWAIN scanner (a device). Its pages
' are the files of a folder handed to it, in name order.
Namespace Vintasoft.Twain

    Public Class VSTwain

        Private ReadOnly sPaginas() As String

        Public Sub New(ByVal carpeta As String)
            sPaginas = System.IO.Directory.GetFiles(carpeta)
            Array.Sort(sPaginas, StringComparer.Ordinal)
        End Sub

        Public Function GetImage(ByVal index As Integer) As Image
            Return Image.FromFile(sPaginas(index))
        End Function

    End Class

End Namespace
