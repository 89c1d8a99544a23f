' Stand-in for the COM monikers that Visual Basic's GetObject resolves on Windows: "LDAP://..."
' (an ADSI directory object, AdsObject.vb) and "winmgmts:..." (a WMI connection, Wmi.vb). The
' module is in the global namespace, so in AdminTool it is found before Microsoft.VisualBasic's
' GetObject and the calls stay as written. Any other name goes on to Visual Basic's GetObject.
Public Module ComMonikers

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("LDAP:", StringComparison.OrdinalIgnoreCase) Then
            Dim ads As New ActiveDs.ADsObject(PathName, Nothing, Nothing)
            ads.Values("objectClass")   ' binds as ADSI does: a missing object fails here
            Return ads
        End If
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            Return New WbemScripting.SWbemServices(PathName)
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function

End Module
