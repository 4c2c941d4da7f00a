''' <summary>
''' Checks SAPHRMA's import flow rules and its projection decision through the IMASynchronization
''' interface, using connector-space entries built by one shared helper. Each test reads its results
''' back from MVEntry attributes or from the ByRef object type.
''' </summary>
Public Class SAPHRMATests
    Private ReadOnly rules As IMASynchronization = New SAPHRMA()

    ''' <summary>
    ''' Fixes sn to "Smith" and givenName to "Ann" so only the status varies, giving "Smith, Ann"
    ''' for cn and "Ann Smith" for displayName.
    ''' </summary>
    Private Shared Function Person(ByVal employeeStatus As String) As CSEntry
        Dim csentry As New CSEntry()
        csentry("sn").Value = "Smith"
        csentry("givenName").Value = "Ann"
        csentry("employeeStatus").Value = employeeStatus
        Return csentry
    End Function

    <Fact>
    Public Sub CnFlowsAsSurnameThenGivenName()
        Dim mventry As New MVEntry()
        rules.MapAttributesForImport("cn", Person("active"), mventry)
        Assert.Equal("Smith, Ann", mventry("cn").Value)
    End Sub

    <Fact>
    Public Sub DisplayNameFlowsAsGivenNameThenSurname()
        Dim mventry As New MVEntry()
        rules.MapAttributesForImport("displayName", Person("active"), mventry)
        Assert.Equal("Ann Smith", mventry("displayName").Value)
    End Sub

    <Fact>
    Public Sub RuleNamesMatchInAnyCaseAndAnUnknownRuleChangesNothing()
        Dim mventry As New MVEntry()
        rules.MapAttributesForImport("CN", Person("active"), mventry)
        rules.MapAttributesForImport("DISPLAYNAME", Person("active"), mventry)
        Assert.Equal("Smith, Ann", mventry("cn").Value)
        Assert.Equal("Ann Smith", mventry("displayName").Value)

        Dim untouched As New MVEntry()
        ' An unknown rule name must leave the metaverse entry untouched, so both attributes read
        ' back as Nothing.
        rules.MapAttributesForImport("mail", Person("active"), untouched)
        Assert.Null(untouched("cn").Value)
        Assert.Null(untouched("displayName").Value)
    End Sub

    <Fact>
    Public Sub ProjectsAPersonWhoseStatusIsNotTerminated()
        Dim objectType As String = Nothing
        Assert.True(rules.ShouldProjectToMV(Person("on leave"), objectType))
        ' An entry with no employeeStatus at all is still projected.
        Assert.True(rules.ShouldProjectToMV(New CSEntry(), objectType))
        Assert.Equal("person", objectType)
    End Sub

    <Fact>
    Public Sub RefusesTerminatedInAnyCaseButStillTypesItPerson()
        Dim objectType As String = Nothing
        ' The capitalised "Terminated" is refused, yet objectType is still set.
        Assert.False(rules.ShouldProjectToMV(Person("Terminated"), objectType))
        Assert.Equal("person", objectType)
    End Sub
End Class
