Public Class EncriptClass
    ''' <summary>
    ''' XORs each character with the repeating key and emits two hex digits per character, so the
    ''' output is twice the input length.
    ''' </summary>
    Public Shared Function Encripta(ByVal pass As String) As String
        Dim tPas, cla, cod As String
        Dim i As Integer
        Dim key As String = "%ü&/@#$A%"
        cla = ""
        For i = 1 To Len(pass)
            tPas = Mid(pass, i, 1)
            cod = Mid(key, (i - 1) Mod Len(key) + 1, 1)
            ' Prefixing "0" and keeping two characters pads values like "A" to "0A".
            cla = cla & Right("0" & Hex(Asc(cod) Xor Asc(tPas)), 2)
        Next
        Encripta = cla
    End Function

    Public Shared Function DesEncripta(ByVal pass As String) As String
        'Desencriptador
        Dim tPas, cla, cod As String
        Dim i, j As Integer
        Dim key As String = "%ü&/@#$A%"
        cla = ""
        j = 1
        ' Reads two hex digits per step, and j counts characters so the key positions match
        ' Encripta.
        For i = 1 To Len(pass) Step 2
            tPas = Mid(pass, i, 2)
            cod = Mid(key, (j - 1) Mod Len(key) + 1, 1)
            cla = cla + Chr(Asc(cod) Xor Val("&h" + tPas))
            j = j + 1
        Next
        DesEncripta = cla
    End Function
End Class
