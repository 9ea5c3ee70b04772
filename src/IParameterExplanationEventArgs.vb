' Event data that holds a parameter's explanation text, or an empty string when no parameter
' instance is given.
Option Explicit On
Friend Class IParameterExplanationEventArgs
    Friend mDescription As String
    Public Sub New(ByVal iPSP As WADServices.WADcParameterInstance)
        If iPSP Is Nothing Then
            Me.mDescription = ""
        Else
            Me.mDescription = iPSP.ParameterExplanation
        End If
    End Sub
End Class
