' Stand-in for Aspose.Words, a paid-licence package that is not to be had. License.SetLicense
' always refuses, as a licence check does, so Document and its conversion are never reached.
Namespace Aspose.Words

    Public Enum SaveFormat
        Rtf = 30
    End Enum

    Public Class License
        Public Sub SetLicense(ByVal stream As Stream)
            Throw New InvalidOperationException("The licence is not valid.")
        End Sub
    End Class

    Public Class Document
        Public Sub New(ByVal stream As Stream)
            Throw New InvalidOperationException("Aspose.Words is not available without a licence.")
        End Sub

        Public Sub Save(ByVal stream As Stream, ByVal format As SaveFormat)
            Throw New InvalidOperationException("Aspose.Words is not available without a licence.")
        End Sub
    End Class

End Namespace
