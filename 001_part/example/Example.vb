' Does the synchronization engine's part, and no more: reads connector-space entries from the file
' named by the argument ("name: value" lines, a blank line between entries), runs each through
' SAPHRMA as the engine calls it, and prints what is projected.
Module Example
    Sub Main(ByVal args As String())
        Dim rules As IMASynchronization = New SAPHRMA()
        rules.Initialize()
        For Each block In IO.File.ReadAllText(args(0)).Replace(vbCr, "").Split(vbLf & vbLf, StringSplitOptions.RemoveEmptyEntries)
            Dim csentry As New CSEntry()
            For Each line In block.Split(vbLf, StringSplitOptions.RemoveEmptyEntries)
                Dim colon As Integer = line.IndexOf(":")
                csentry(line.Substring(0, colon).Trim()).Value = line.Substring(colon + 1).Trim()
            Next

            Dim objectType As String = Nothing
            If rules.ShouldProjectToMV(csentry, objectType) Then
                Dim mventry As New MVEntry()
                rules.MapAttributesForImport("cn", csentry, mventry)
                rules.MapAttributesForImport("displayName", csentry, mventry)
                Console.WriteLine("objecttype: " & objectType)
                Console.WriteLine("cn: " & mventry("cn").Value)
                Console.WriteLine("displayName: " & mventry("displayName").Value)
            Else
                Console.WriteLine("not projected: " & csentry("givenName").Value & " " & csentry("sn").Value)
            End If
            Console.WriteLine()
        Next
        rules.Terminate()
    End Sub
End Module
