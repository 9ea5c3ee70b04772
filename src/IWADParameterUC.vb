' Defines the contract for a user control that edits one WAD parameter instance. Hosts can refresh
' it, detach it or rebind it to a new instance, hear about updates before and after they happen,
' and read its size, shrink flags and underlying Control.
Imports com.sap.bi.et.wad.WADServices

Friend Interface IWADParameterUC

    Sub RefreshControl()
    Sub DetachNode()
    Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance)

    Event PriorUpdate(ByVal e As Object, ByVal eArgs As IPUCUpdateChangeEventArgs)
    Event PostUpdate(ByVal e As Object, ByVal eArgs As IPUCUpdateChangeEventArgs)
    Event DisplayParameterExplanation(ByVal eSender As Object, ByVal iExplanation As IParameterExplanationEventArgs)
    Event UCSizeChanged()

    Property Width() As Integer
    Property Height() As Integer
    ReadOnly Property CanXShrink() As Boolean
    ReadOnly Property CanYShrink() As Boolean
    ReadOnly Property UC() As Control

    ''' <summary>
    ''' The parameter order is height first, then width, which is the reverse of the order the Width
    ''' and Height properties are declared in.
    ''' </summary>
    Sub ForceReSize(ByVal heigth As Integer, ByVal width As Integer)

End Interface
