' Carries, as event data, a parameter editor control, the control that raised the update, and the
' parameter instance it was bound to.
Imports System.Windows.Forms
Public Class IPUCUpdateChangeEventArgs
    Friend IPUC As IWADParameterUC
    Friend RaiserControl As Control
    Friend TagPInstance As WADServices.WADcParameterInstance
    Friend Sub New(ByVal iIPUC As IWADParameterUC, ByVal iRaisercontrol As Control, ByVal iTagXel As WADServices.WADcParameterInstance)
        Me.IPUC = iIPUC
        Me.RaiserControl = iRaisercontrol
        Me.TagPInstance = iTagXel
    End Sub
End Class
