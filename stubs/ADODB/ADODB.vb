' Stand-in for the ADODB COM library (Microsoft ActiveX Data Objects 2.x): Connection and Field,
' only the members the add-ins use. Connection hands on to an ODBC connection, so Open really
' reaches the configured server and a wrong password surfaces as an exception.
Imports System.Data.Odbc

Namespace ADODB

    Public Class Connection
        Private cnn As OdbcConnection

        Public Property ConnectionString As String = ""

        Public Sub Open()
            Close()
            cnn = New OdbcConnection(ConnectionString)
            cnn.Open()
        End Sub

        Public Sub Close()
            If cnn IsNot Nothing Then
                cnn.Close()
                cnn.Dispose()
                cnn = Nothing
            End If
        End Sub
    End Class

    ' Named only by Funzioni.Nd(Campo As Field).
    Public Class Field
        Public Property Value As Object
    End Class

End Namespace
