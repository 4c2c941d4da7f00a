' A plain stand-in for the synchronization engine's Microsoft.MetadirectoryServices types. The engine
' is a host program that is not to be had here; this holds only what SAPHRMA and its example call.
Namespace Microsoft.MetadirectoryServices

    Public Interface IMASynchronization
        Sub Initialize()
        Sub Terminate()
        Function ShouldProjectToMV(ByVal csentry As CSEntry, ByRef MVObjectType As String) As Boolean
        Function FilterForDisconnection(ByVal csentry As CSEntry) As Boolean
        Sub MapAttributesForJoin(ByVal FlowRuleName As String, ByVal csentry As CSEntry, ByRef values As ValueCollection)
        Function ResolveJoinSearch(ByVal joinCriteriaName As String, ByVal csentry As CSEntry, ByVal rgmventry() As MVEntry, ByRef imventry As Integer, ByRef MVObjectType As String) As Boolean
        Sub MapAttributesForImport(ByVal FlowRuleName As String, ByVal csentry As CSEntry, ByVal mventry As MVEntry)
        Sub MapAttributesForExport(ByVal FlowRuleName As String, ByVal mventry As MVEntry, ByVal csentry As CSEntry)
        Function Deprovision(ByVal csentry As CSEntry) As DeprovisionAction
    End Interface

    ' An entry's attributes by name; an attribute that was never set has the Value Nothing and is not present.
    Public MustInherit Class Entry
        Private ReadOnly attributes As New Dictionary(Of String, Attrib)

        Default Public ReadOnly Property Item(ByVal attributeName As String) As Attrib
            Get
                If Not attributes.ContainsKey(attributeName) Then
                    attributes(attributeName) = New Attrib()
                End If
                Return attributes(attributeName)
            End Get
        End Property
    End Class

    ' A connector-space entry.
    Public Class CSEntry
        Inherits Entry
    End Class

    ' A metaverse entry.
    Public Class MVEntry
        Inherits Entry
    End Class

    Public Class Attrib
        Public Property Value As String

        Public ReadOnly Property IsPresent As Boolean
            Get
                Return Value IsNot Nothing
            End Get
        End Property
    End Class

    Public Class ValueCollection
    End Class

    Public Enum DeprovisionAction
        Disconnect
    End Enum

    Public Class EntryPointNotImplementedException
        Inherits Exception
    End Class
End Namespace
