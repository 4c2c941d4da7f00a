Imports System
Imports Microsoft.MetadirectoryServices

Public Class SAPHRMA
    Implements IMASynchronization


    Sub MapAttributesForImport(ByVal FlowRuleName As String, ByVal csentry As CSEntry, ByVal mventry As MVEntry) Implements IMASynchronization.MapAttributesForImport
        ' Rule names are lowercased before matching, so the case labels must stay lowercase. A
        ' rule name that matches no label leaves the metaverse entry unchanged.
        Select Case FlowRuleName.ToLower
            Case "cn"
                ' Surname comes first: sn "Smith" and givenName "Ann" give "Smith, Ann".
                mventry("cn").Value = csentry("sn").Value & ", " & csentry("givenName").Value

            Case "displayname"
                ' Given name comes first, giving "Ann Smith".
                mventry("displayName").Value = csentry("givenName").Value & " " & csentry("sn").Value

        End Select
    End Sub

    Function ShouldProjectToMV(ByVal csentry As CSEntry, ByRef MVObjectType As String) As Boolean Implements IMASynchronization.ShouldProjectToMV
        Dim result As Boolean = True
        ' The object type is set even when projection is refused.
        MVObjectType = "person"

        ' The comparison ignores case, so "Terminated" and "TERMINATED" are both skipped. Any
        ' other status, including an unexpected one or none, is projected.
        If csentry("employeeStatus").IsPresent AndAlso csentry("employeeStatus").Value.ToLower.Equals("terminated") Then
            result = False
        End If

        Return result
    End Function

    Function Deprovision(ByVal csentry As CSEntry) As Microsoft.MetadirectoryServices.DeprovisionAction Implements Microsoft.MetadirectoryServices.IMASynchronization.Deprovision
        Throw New EntryPointNotImplementedException()
    End Function

    Function FilterForDisconnection(ByVal csentry As CSEntry) As Boolean Implements Microsoft.MetadirectoryServices.IMASynchronization.FilterForDisconnection
        Throw New EntryPointNotImplementedException()
    End Function

    Sub MapAttributesForExport(ByVal FlowRuleName As String, ByVal mventry As MVEntry, ByVal csentry As CSEntry) Implements Microsoft.MetadirectoryServices.IMASynchronization.MapAttributesForExport
        Throw New EntryPointNotImplementedException()
    End Sub

    Sub MapAttributesForJoin(ByVal FlowRuleName As String, ByVal csentry As CSEntry, ByRef values As ValueCollection) Implements Microsoft.MetadirectoryServices.IMASynchronization.MapAttributesForJoin
        Throw New EntryPointNotImplementedException()
    End Sub

    Function ResolveJoinSearch(ByVal joinCriteriaName As String, ByVal csentry As CSEntry, ByVal rgmventry() As MVEntry, ByRef imventry As Integer, ByRef MVObjectType As String) As Boolean Implements Microsoft.MetadirectoryServices.IMASynchronization.ResolveJoinSearch
        Throw New EntryPointNotImplementedException()
    End Function

    Sub Initialize() Implements Microsoft.MetadirectoryServices.IMASynchronization.Initialize
    End Sub

    Sub Terminate() Implements Microsoft.MetadirectoryServices.IMASynchronization.Terminate
    End Sub
End Class
