' Stand-in for the designer program's parameter model (com.sap.bi.et.wad.WADServices): the
' parameter-set document and its parameters, their metadata read from the item-type definitions
' (ItemTypeDefinitions.xml beside this assembly), the property grid's colours, and the value help
' read from the value lists of those definitions (in the designer they come from a server).
Imports System.IO
Imports com.sap.bi.et.wad.wadconst

Namespace com.sap.bi.et.wad.WADServices

    Public Class ParameterSetResizeException
        Inherits Exception

        Public Sub New(ByVal iMessage As String)
            MyBase.New(iMessage)
        End Sub
    End Class

    Public Class PSParameterSet
        Public Const cNamespace As String = "http://xml.sap.com/2005/01/bi/wad/bisp"
        Public Const cCompositeMaxColsCompact As Integer = 3
        Public Shared ctlTooltip As New ToolTip()
        Public Shared cColorDialog1 As New ColorDialog()
        Public Shared ReadOnly cNSMGR As XmlNamespaceManager = CreateNamespaceManager()

        Private Shared Function CreateNamespaceManager() As XmlNamespaceManager
            Dim lMgr As New XmlNamespaceManager(New NameTable())
            lMgr.AddNamespace("bi", cNamespace)
            Return lMgr
        End Function

        ''' <summary>Writes the text, or "not set", into the parameter held in the control's Tag.</summary>
        Public Shared Sub SetTagNode(ByVal iCtl As Control, ByVal iText As String, ByVal iIsNotSet As Boolean)
            If TypeOf iCtl.Tag Is WADcParameterInstance Then
                CType(iCtl.Tag, WADcParameterInstance).setValue(iText, iIsNotSet)
            ElseIf TypeOf iCtl.Tag Is XmlElement Then
                CType(iCtl.Tag, XmlElement).SetAttribute("value", If(iIsNotSet, "%NV%", iText))
            End If
        End Sub

        ''' <summary>The kind of a parameter; the instances are compared with Is.</summary>
        Public NotInheritable Class PARAMTYPE
            Public Shared ReadOnly NORMAL As New PARAMTYPE()
            Public Shared ReadOnly COLOR As New PARAMTYPE()
            Public Shared ReadOnly scHIDDEN As New PARAMTYPE()

            Private Sub New()
            End Sub
        End Class
    End Class

    Public Class WADPropertyGridColors
        Public Shared cBGColorNotSet As Color = SystemColors.Window
        Public Shared cFGColorNotSet As Color = Color.Gray
        Public Shared cBGColorDifferent As Color = Color.LightYellow
        Public Shared cFGColorDifferent As Color = Color.Black
        Public Shared cBGColorSame As Color = SystemColors.Window
        Public Shared cFGColorSame As Color = Color.Black
        Public Shared cBGColorMandatory As Color = Color.MistyRose
        Public Shared cFGColorMandatory As Color = Color.DarkRed
        Public Shared cFGColorWarning As Color = Color.Red
        Public Shared cFontNotSet As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Italic)
        Public Shared cFontDifferent As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Bold)
        Public Shared cFontSame As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Regular)
        Public Shared cFontMandatory As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Bold)
        Public Shared cFontLabel As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Regular)
        Public Shared cFontCompositeLabel As New Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Bold)
        Public Shared cBGColorLabel As Color = SystemColors.Control
        Public Shared cBGColorReadonly As Color = Color.Gainsboro
        Public Shared cBGColorEntry As Color = SystemColors.Window
        Public Shared cBGColorCollectionPanel As Color = Color.WhiteSmoke
        Public Shared cBGColorColumnHeadLabel As Color = Color.LightSteelBlue
        Public Shared cBGColorTopline As Color = Color.SteelBlue
        Public Shared cBGCompositeLineSelected As Color = Color.LightBlue
        Public Shared cBGCompositeLineUnSelected As Color = SystemColors.Window
        Public Shared cBGColorCompositePanel As Color = Color.AliceBlue
        Public Shared cBGMoreButtonFill As Color = SystemColors.Control
        Public Shared cColorLabelBack As Color = SystemColors.Control
        Public Shared cBGMoreButtonFlatStyle As FlatStyle = FlatStyle.Popup
        Public Shared cTopLineVisible As Boolean = True
    End Class

    ''' <summary>
    ''' A parameter-set document: its bi:param elements are created as WADcParameterInstance, and
    ''' loading it records each parameter's value as its original value.
    ''' </summary>
    Public Class WADcParameterDocument
        Inherits XmlDocument

        ''' <summary>
        ''' XmlDocument.Load builds each element through this overload, and so does
        ''' XmlElement.CloneNode, through the owner document. Every bi:param that is read from a
        ''' file or cloned therefore comes out as a WADcParameterInstance. The casts in Load,
        ''' ParameterRoot and CloneNode depend on that.
        ''' </summary>
        Public Overrides Function CreateElement(ByVal prefix As String, ByVal localName As String, ByVal namespaceURI As String) As XmlElement
            If localName = "param" AndAlso namespaceURI = PSParameterSet.cNamespace Then
                Return New WADcParameterInstance(prefix, localName, namespaceURI, Me)
            End If
            Return MyBase.CreateElement(prefix, localName, namespaceURI)
        End Function

        ''' <summary>
        ''' XmlDocument.Load(String), which WADcParameterSet calls, reads the file through this
        ''' XmlReader overload. That is how the loop that records mLoadedValue runs for a parameter
        ''' set loaded from a file name.
        ''' </summary>
        Public Overrides Sub Load(ByVal reader As XmlReader)
            MyBase.Load(reader)
            For Each lParam As WADcParameterInstance In SelectNodes("//bi:param", PSParameterSet.cNSMGR)
                lParam.mLoadedValue = lParam.Value
            Next
        End Sub
    End Class

    ''' <summary>A loaded parameter set.</summary>
    Public Class WADcParameterSet
        Public ReadOnly Document As WADcParameterDocument

        Public Sub New(ByVal iFileName As String)
            Document = New WADcParameterDocument()
            Document.Load(iFileName)
        End Sub

        ''' <summary>The first parameter of the first parameter set; its children are the item's parameters.</summary>
        Public ReadOnly Property ParameterRoot() As WADcParameterInstance
            Get
                Return CType(Document.SelectSingleNode("//bi:parameterset/bi:param", PSParameterSet.cNSMGR), WADcParameterInstance)
            End Get
        End Property
    End Class

    ''' <summary>One bi:param element of the parameter-set document.</summary>
    Public Class WADcParameterInstance
        Inherits XmlElement

        Public Class WADcParameterInstanceEventArgs
            Inherits EventArgs
        End Class

        Public Event RecreateDefaultLine(ByVal iSender As Object, ByVal e As WADcParameterInstanceEventArgs)

        Friend mLoadedValue As String
        ''' <summary>For a collection: its template ("*") row, which is not in the document.</summary>
        Private mTemplate As WADcParameterInstance
        ''' <summary>For a template row: the collection it belongs to.</summary>
        Private mCollection As WADcParameterInstance
        Private mMDParam As WADcMDParam

        Protected Friend Sub New(ByVal iPrefix As String, ByVal iLocalName As String, ByVal iNamespace As String, ByVal iDoc As XmlDocument)
            MyBase.New(iPrefix, iLocalName, iNamespace, iDoc)
        End Sub

#Region "Metadata"
        Public ReadOnly Property MDParam() As WADcMDParam
            Get
                If mMDParam Is Nothing Then
                    Dim lParent As WADcParameterInstance = ParentParam
                    If lParent Is Nothing Then
                        mMDParam = WADcMDParam.GetItemType(ContextNode.GetAttribute("type"))
                    ElseIf lParent.MDParam.isCollection Then
                        mMDParam = lParent.MDParam.RowDefinition
                    Else
                        mMDParam = lParent.MDParam.ChildDefinition(ParamName)
                    End If
                End If
                Return mMDParam
            End Get
        End Property

        ''' <summary>The collection of a template row, else the parent element when it is a parameter.</summary>
        Private ReadOnly Property ParentParam() As WADcParameterInstance
            Get
                If mCollection IsNot Nothing Then Return mCollection
                Return TryCast(ParentNode, WADcParameterInstance)
            End Get
        End Property

        Public Function ClassifyAttributeDisplay(ByVal iAsField As Boolean, ByVal iIsTopLevel As Boolean) As WADcMDParam.EnumAttributeDisplayCategory
            If isHidden AndAlso Not PubSettings.AppSettings.UnhideHidden Then Return WADcMDParam.EnumAttributeDisplayCategory.WADNothingDisplay
            Dim lCategory As WADcMDParam.EnumAttributeDisplayCategory = MDParam.Category
            Select Case lCategory
                Case WADcMDParam.EnumAttributeDisplayCategory.WADNopLine
                    ' Opened on its own (in a popup), a sub-dialog parameter shows its content.
                    If iIsTopLevel Then
                        If MDParam.ChildDefinitions.Count > 0 Then Return WADcMDParam.EnumAttributeDisplayCategory.VerticalBox1
                        Return WADcMDParam.EnumAttributeDisplayCategory.WADNormalLine
                    End If
                Case WADcMDParam.EnumAttributeDisplayCategory.WADCollectionSubDialogLine, WADcMDParam.EnumAttributeDisplayCategory.WADCollectionOrderedCollectionLine
                    If iIsTopLevel Then Return WADcMDParam.EnumAttributeDisplayCategory.Collection
                Case WADcMDParam.EnumAttributeDisplayCategory.WADNormalLine
                Case Else
                    ' A field has room for one line: anything larger opens as a sub-dialog.
                    If iAsField Then Return WADcMDParam.EnumAttributeDisplayCategory.WADNopLine
            End Select
            Return lCategory
        End Function

        Public ReadOnly Property PARAMTYPE() As PSParameterSet.PARAMTYPE
            Get
                Return MDParam.ParamType()
            End Get
        End Property

        Public ReadOnly Property isHidden() As Boolean
            Get
                Return MDParam.ParamType() Is PSParameterSet.PARAMTYPE.scHIDDEN
            End Get
        End Property

        Public ReadOnly Property ExpansionKey() As String
            Get
                Return If(MDParam.Attribute("group"), ParamName)
            End Get
        End Property

        Public ReadOnly Property ParameterExplanation() As String
            Get
                Return If(MDParam.Attribute("explanation"), "")
            End Get
        End Property

        Public ReadOnly Property LabelText() As String
            Get
                If PubSettings.AppSettings.TechNameMode Then Return ParamName
                Return If(MDParam.Attribute("label"), ParamName)
            End Get
        End Property

        Public ReadOnly Property LabelDescription() As String
            Get
                Return MDParam.Attribute("description")
            End Get
        End Property

        Public ReadOnly Property ParamName() As String
            Get
                Return GetAttribute("name")
            End Get
        End Property

        Public ReadOnly Property MaxLength() As Integer
            Get
                Return CInt(Val(MDParam.Attribute("maxlength")))
            End Get
        End Property

        ''' <summary>
        ''' This property Shadows XmlNode.IsReadOnly rather than overriding it. A call made through
        ''' an XmlNode or XmlElement reference still gets the XML read-only state of the node. Only
        ''' a call through a WADcParameterInstance reference gets this metadata flag.
        ''' </summary>
        Public Shadows ReadOnly Property IsReadOnly() As Boolean
            Get
                ' The rows and children of a read-only parameter are fixed too.
                Return MDParam.Flag("readonly") OrElse (ParentParam IsNot Nothing AndAlso ParentParam.IsReadOnly)
            End Get
        End Property

        ''' <summary>The element of the owning item, whose type attribute names the item type.</summary>
        Public ReadOnly Property ContextNode() As XmlElement
            Get
                Dim lNode As XmlNode = If(mCollection, CType(Me, XmlNode))
                While lNode IsNot Nothing AndAlso (TypeOf lNode Is WADcParameterInstance OrElse lNode.LocalName = "parameterset")
                    lNode = lNode.ParentNode
                End While
                Return TryCast(lNode, XmlElement)
            End Get
        End Property

        Public ReadOnly Property DEBUGSTRING() As String
            Get
                Return ParamName & "=" & Value & " [" & getUniqueTreePosition() & "]"
            End Get
        End Property

        ''' <summary>The position of each ancestor parameter among its siblings, from the root down.</summary>
        Public Function getUniqueTreePosition() As String
            If mCollection IsNot Nothing Then Return mCollection.getUniqueTreePosition() & "_T"
            Dim lParent As WADcParameterInstance = TryCast(ParentNode, WADcParameterInstance)
            If lParent Is Nothing Then Return "0"
            Return lParent.getUniqueTreePosition() & "_" & lParent.ChildParams.IndexOf(Me).ToString()
        End Function
#End Region

#Region "Value"
        ''' <summary>The value attribute; "%NV%" means not set, "%NM%" mandatory and not set.</summary>
        Public Overrides Property Value() As String
            Get
                ' XmlElement.Value is Nothing for an element and cannot be set. This override
                ' reads and writes the value attribute instead, and an element without that
                ' attribute reads as "%NV%". Code that goes through XmlNode.Value therefore sees
                ' the parameter value here, not the behaviour of an ordinary element.
                If Not HasAttribute("value") Then Return "%NV%"
                Return GetAttribute("value")
            End Get
            Set(ByVal value As String)
                SetAttribute("value", value)
            End Set
        End Property

        ''' <summary>The value as loaded, or the default value where it was not set.</summary>
        Public ReadOnly Property PrevValue() As String
            Get
                Dim lValue As String = If(mLoadedValue, "%NV%")
                If lValue = "%NV%" OrElse lValue = "%NM%" Then Return If(MDParam.Attribute("default"), "")
                Return lValue
            End Get
        End Property

        ''' <summary>The text shown while the value is not set: the default's text.</summary>
        Public ReadOnly Property IndeterminedText() As String
            Get
                Return If(MDParam.Attribute("defaulttext"), If(MDParam.Attribute("default"), ""))
            End Get
        End Property

        Public ReadOnly Property IsNotSet() As Boolean
            Get
                Return Value = "%NV%" OrElse Value = "%NM%"
            End Get
        End Property

        Public ReadOnly Property IsDifferent() As Boolean
            Get
                Return Value <> If(mLoadedValue, "%NV%")
            End Get
        End Property

        Public ReadOnly Property hasValue() As Boolean
            Get
                Return HasAttribute("value")
            End Get
        End Property

        Public Function ValueText(Optional ByVal iForDisplay As Boolean = False) As String
            If iForDisplay AndAlso PubSettings.AppSettings.TechNameMode Then Return Value
            ' Shown while not set: the default's text.
            If iForDisplay AndAlso IsNotSet AndAlso Not HasAttribute("text") Then Return IndeterminedText
            Return GetAttribute("text")
        End Function

        Public Function ValueDescription(Optional ByVal iLong As Boolean = False) As String
            Dim lText As String
            If IsNotSet Then
                lText = IndeterminedText & " " & WADR3Text.cDEFAULT
            Else
                lText = Value
                If GetAttribute("text") <> "" Then lText &= " (" & GetAttribute("text") & ")"
            End If
            If iLong AndAlso LabelDescription <> "" Then lText = LabelDescription & ": " & lText
            Return lText
        End Function

        Public Sub setValue(ByVal iValue As String, ByVal iIsNotSet As Boolean)
            Value = If(iIsNotSet, "%NV%", iValue)
            RemoveAttribute("text")
        End Sub

        Public Sub setValue(ByVal iKey As String, ByVal iText As String)
            Value = iKey
            If iText Is Nothing OrElse iText = "%NV%" Then
                RemoveAttribute("text")
            Else
                SetAttribute("text", iText)
            End If
        End Sub
#End Region

#Region "Children and collections"
        ''' <summary>
        ''' The child parameters in document order. For a collection, entry 0 is the template
        ''' ("*") row and 1..n are the real rows.
        ''' </summary>
        Public ReadOnly Property ChildParams() As ArrayList
            Get
                Dim lList As New ArrayList()
                If MDParam.isCollection Then
                    If mTemplate Is Nothing Then mTemplate = NewRow()
                    lList.Add(mTemplate)
                End If
                For Each lNode As XmlNode In ChildNodes
                    If TypeOf lNode Is WADcParameterInstance Then lList.Add(lNode)
                Next
                Return lList
            End Get
        End Property

        Public ReadOnly Property ChildParamsCount() As Integer
            Get
                Return ChildParams.Count
            End Get
        End Property

        Public ReadOnly Property VisibleChildParams() As ArrayList
            Get
                Dim lList As New ArrayList()
                For Each lChild As WADcParameterInstance In ChildParams
                    If lChild.IsVisible Then lList.Add(lChild)
                Next
                Return lList
            End Get
        End Property

        Private ReadOnly Property IsVisible() As Boolean
            Get
                Return Not isHidden OrElse PubSettings.AppSettings.UnhideHidden
            End Get
        End Property

        ''' <summary>True for a visible leaf, and for a parameter with a visible child.</summary>
        Public ReadOnly Property HasVisibleChildren() As Boolean
            Get
                Dim lChildren As ArrayList = ChildParams
                If lChildren.Count = 0 Then Return IsVisible
                Return VisibleChildParams.Count > 0
            End Get
        End Property

        Public ReadOnly Property IsHugeCollection() As Boolean
            Get
                Dim lLimit As String = MDParam.Attribute("hugelimit")
                Return lLimit IsNot Nothing AndAlso ChildParams.Count - 1 > CInt(lLimit)
            End Get
        End Property

        ''' <summary>Records the row's display number.</summary>
        Public Sub setIndex(ByVal iIndex As Integer)
            SetAttribute("index", iIndex.ToString())
        End Sub

        ''' <summary>Adds a row made from the template after iRef, or at the end.</summary>
        Public Sub insertRow(ByVal iRef As WADcParameterInstance)
            Dim lRow As XmlNode = ChildParams(0).CloneNode(True)
            If iRef IsNot Nothing AndAlso iRef.ParentNode Is Me Then
                InsertAfter(lRow, iRef)
            Else
                AppendChild(lRow)
            End If
            Renumber()
        End Sub

        Public Sub DeleteRow(ByVal iRow As WADcParameterInstance)
            If iRow.ParentNode Is Me Then RemoveChild(iRow)
            Renumber()
        End Sub

        Public Sub moveRowUp(ByVal iRow As WADcParameterInstance)
            Dim lPrev As WADcParameterInstance = NeighbourRow(iRow, False)
            If lPrev IsNot Nothing Then InsertBefore(RemoveChild(iRow), lPrev)
            Renumber()
        End Sub

        Public Sub moveRowDown(ByVal iRow As WADcParameterInstance)
            Dim lNext As WADcParameterInstance = NeighbourRow(iRow, True)
            If lNext IsNot Nothing Then InsertAfter(RemoveChild(iRow), lNext)
            Renumber()
        End Sub

        ''' <summary>Records the number of each real row again after the rows changed.</summary>
        Private Sub Renumber()
            Dim lRows As ArrayList = ChildParams
            For i As Integer = 1 To lRows.Count - 1
                CType(lRows(i), WADcParameterInstance).setIndex(i)
            Next
        End Sub

        Private Function NeighbourRow(ByVal iRow As WADcParameterInstance, ByVal iNext As Boolean) As WADcParameterInstance
            If iRow.ParentNode IsNot Me Then Return Nothing
            Dim lNode As XmlNode = If(iNext, iRow.NextSibling, iRow.PreviousSibling)
            While lNode IsNot Nothing AndAlso Not TypeOf lNode Is WADcParameterInstance
                lNode = If(iNext, lNode.NextSibling, lNode.PreviousSibling)
            End While
            Return CType(lNode, WADcParameterInstance)
        End Function

        ''' <summary>Called on a template row: it becomes the last real row, and the collection gets a new template.</summary>
        Public Sub MakeNonSampleRow()
            If mCollection Is Nothing Then Return
            Dim lCollection As WADcParameterInstance = mCollection
            mCollection = Nothing
            lCollection.mTemplate = Nothing
            lCollection.AppendChild(Me)
            lCollection.Renumber()
        End Sub

        ''' <summary>A new template row for this collection, made from its row definition.</summary>
        Private Function NewRow() As WADcParameterInstance
            Dim lRow As WADcParameterInstance = MDParam.RowDefinition.CreateInstance(OwnerDocument)
            lRow.mCollection = Me
            Return lRow
        End Function

        Public Overrides Function CloneNode(ByVal deep As Boolean) As XmlNode
            ' The base clone copies the XML attributes and, when deep is True, the children, but
            ' not the fields of this class. Only the cached metadata is copied across. The clone
            ' keeps no template or collection link, so a row cloned from the template by insertRow
            ' is an ordinary row.
            Dim lClone As WADcParameterInstance = CType(MyBase.CloneNode(deep), WADcParameterInstance)
            lClone.mMDParam = mMDParam
            Return lClone
        End Function
#End Region

    End Class

    ''' <summary>
    ''' The metadata of a parameter: one param element of the item-type definitions.
    ''' </summary>
    Public Class WADcMDParam
        Public Enum ENUMTypeName
            UNKNOWN
            Check
            NumberChar
            DECIMALCHAR
            INT4
            varname
            varnames
            VHSub
            VHTabStrip
            VHDropDown
            VHAuto
            VectorAxes
            VECTOR
            DATE8
            COMPLEX
            color
        End Enum

        Public Enum EnumAttributeDisplayCategory
            WADNormalLine = 1
            WADCompositionLabelLine = 2
            VerticalBox1 = 3
            WADCollectionSubDialogLine = 4
            WADCollectionOrderedCollectionLine = 5
            Collection = 6
            Collection2 = 7
            WADCollectionOrderedCollectionBox = 8
            ExpandedCollection = 9
            Choice = 10
            Choice2 = 11
            WADNopLine = 12
            WADNothingDisplay = 1024
        End Enum

        Public Enum EnumTextDisplayStyle
            none
            keyAndText
        End Enum

        Private Shared smDefinitions As XmlDocument
        Private ReadOnly mElement As XmlElement

        Private Sub New(ByVal iElement As XmlElement)
            mElement = iElement
        End Sub

        ''' <summary>Loads the item-type definitions; without a call, ItemTypeDefinitions.xml beside this assembly is read.</summary>
        Public Shared Sub LoadDefinitions(ByVal iFileName As String)
            Dim lDoc As New XmlDocument()
            lDoc.Load(iFileName)
            smDefinitions = lDoc
        End Sub

        Friend Shared Function GetItemType(ByVal iType As String) As WADcMDParam
            If smDefinitions Is Nothing Then
                LoadDefinitions(Path.Combine(Path.GetDirectoryName(New Uri(GetType(WADcMDParam).Assembly.CodeBase).LocalPath), "ItemTypeDefinitions.xml"))
            End If
            Dim lElement As XmlElement = CType(smDefinitions.SelectSingleNode("/definitions/itemtype[@name='" & iType.Replace("'", "") & "']"), XmlElement)
            If lElement Is Nothing Then Throw New InvalidOperationException("No definition of the item type " & iType)
            Return New WADcMDParam(lElement)
        End Function

        Friend Function Attribute(ByVal iName As String) As String
            If Not mElement.HasAttribute(iName) Then Return Nothing
            Return mElement.GetAttribute(iName)
        End Function

        Friend Function Flag(ByVal iName As String) As Boolean
            Return Attribute(iName) = "true"
        End Function

        Friend ReadOnly Property ChildDefinitions() As XmlNodeList
            Get
                Return mElement.SelectNodes("param")
            End Get
        End Property

        Friend Function ChildDefinition(ByVal iName As String) As WADcMDParam
            For Each lElement As XmlElement In ChildDefinitions
                If lElement.GetAttribute("name") = iName Then Return New WADcMDParam(lElement)
            Next
            Throw New InvalidOperationException("No definition of the parameter " & iName)
        End Function

        Friend ReadOnly Property isCollection() As Boolean
            Get
                Select Case Category
                    Case EnumAttributeDisplayCategory.Collection, EnumAttributeDisplayCategory.Collection2, EnumAttributeDisplayCategory.ExpandedCollection,
                         EnumAttributeDisplayCategory.WADCollectionOrderedCollectionBox, EnumAttributeDisplayCategory.WADCollectionSubDialogLine,
                         EnumAttributeDisplayCategory.WADCollectionOrderedCollectionLine
                        Return True
                End Select
                Return False
            End Get
        End Property

        ''' <summary>The definition of a collection's rows: its one child definition.</summary>
        Friend ReadOnly Property RowDefinition() As WADcMDParam
            Get
                Return New WADcMDParam(CType(ChildDefinitions(0), XmlElement))
            End Get
        End Property

        ''' <summary>A new parameter of this definition, not set, with the children its definition names.</summary>
        Friend Function CreateInstance(ByVal iDoc As XmlDocument) As WADcParameterInstance
            Dim lParam As WADcParameterInstance = CType(iDoc.CreateElement("bi", "param", PSParameterSet.cNamespace), WADcParameterInstance)
            lParam.SetAttribute("name", mElement.GetAttribute("name"))
            lParam.SetAttribute("value", "%NV%")
            If Not isCollection Then
                For Each lElement As XmlElement In ChildDefinitions
                    lParam.AppendChild(New WADcMDParam(lElement).CreateInstance(iDoc))
                Next
            End If
            Return lParam
        End Function

        Friend ReadOnly Property Category() As EnumAttributeDisplayCategory
            Get
                Return CType([Enum].Parse(GetType(EnumAttributeDisplayCategory), If(Attribute("category"), "WADNormalLine")), EnumAttributeDisplayCategory)
            End Get
        End Property

        Public Function ParamType() As PSParameterSet.PARAMTYPE
            If Flag("hidden") Then Return PSParameterSet.PARAMTYPE.scHIDDEN
            If DisplayType = ENUMTypeName.color Then Return PSParameterSet.PARAMTYPE.COLOR
            Return PSParameterSet.PARAMTYPE.NORMAL
        End Function

        Public ReadOnly Property DisplayType() As ENUMTypeName
            Get
                Return CType([Enum].Parse(GetType(ENUMTypeName), If(Attribute("type"), "UNKNOWN")), ENUMTypeName)
            End Get
        End Property

        Public ReadOnly Property F4TYPE() As String
            Get
                Return Attribute("f4type")
            End Get
        End Property

        Public ReadOnly Property isVolatile() As Boolean
            Get
                Return Flag("volatile")
            End Get
        End Property

        Public ReadOnly Property hasHistory() As Boolean
            Get
                Return Flag("history")
            End Get
        End Property

        Public ReadOnly Property MANDATORY() As Boolean
            Get
                Return Flag("mandatory")
            End Get
        End Property

        Public ReadOnly Property isKeyValue() As Boolean
            Get
                Return Flag("keyvalue")
            End Get
        End Property

        Public ReadOnly Property isOrdered() As Boolean
            Get
                Return Flag("ordered")
            End Get
        End Property

        Public ReadOnly Property isCompositeCollection() As Boolean
            Get
                Return isCollection AndAlso RowDefinition.ChildDefinitions.Count > 0
            End Get
        End Property

        Public ReadOnly Property TextDisplayStyle() As EnumTextDisplayStyle
            Get
                If Attribute("textdisplay") = "none" Then Return EnumTextDisplayStyle.none
                Return EnumTextDisplayStyle.keyAndText
            End Get
        End Property

        ''' <summary>The value list of the definition: its value elements.</summary>
        Friend ReadOnly Property Values() As XmlNodeList
            Get
                Return mElement.SelectNodes("value")
            End Get
        End Property
    End Class

End Namespace
