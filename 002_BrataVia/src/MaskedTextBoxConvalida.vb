''' <summary>
''' MaskedTextBox whose ValidateText also works under Mono, where the base method throws
''' NotImplementedException: the text converted to ValidatingType, Nothing when it does not convert.
''' </summary>
Public Class MaskedTextBoxConvalida
    Inherits System.Windows.Forms.MaskedTextBox

    Public Shadows Function ValidateText() As Object
        Try
            Return Convert.ChangeType(Text, ValidatingType)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
