''' <summary>
''' Layout options: group display, collection indent and composite column limit.
''' </summary>
Public Class ParamersetVisualization
    Public GroupsOn As Boolean = True
    Public CollectionIndent As Integer = 10
    Public CompositeColumnLimit As Integer = 3
End Class
