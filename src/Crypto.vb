Module Crypto

    Public Function EncryptText(ByVal strText As String, ByVal strPwd As String)
        Dim i, j As Integer
        Dim strBuff As String
        strPwd = UCase(strPwd)
        If Len(strPwd) Then
            For i = 1 To Len(strText)
                ' Zeichen in der Tabelle suchen
                j = Asc(Mid$(strText, i, 1))
                ' Zeichen aus dem Passwort addieren
                j = j + Asc(Mid$(strPwd, i Mod Len(strPwd) + 1, 1))
                ' Verschlüsseltes Zeichen hinzufügen
                strBuff = strBuff & Chr(j And 255)
            Next
        Else
            strBuff = strText
        End If
        ' Rückgabe des verschlüsselten Textes
        EncryptText = strBuff
    End Function

    ' Entschlüsseln
    Public Function DecryptText(ByVal strText As String, ByVal strPwd As String)
        Dim i, j As Integer
        Dim strBuff As String
        strPwd = UCase(strPwd)
        If Len(strPwd) Then
            For i = 1 To Len(strText)
                ' Zeichen in der Tabelle suchen
                j = Asc(Mid$(strText, i, 1))
                ' Zeichen aus Passwort subtrahieren
                j = j - Asc(Mid$(strPwd, i Mod Len(strPwd) + 1, 1))
                ' Zeichen hinzufügen
                strBuff = strBuff & Chr(j And 255)
            Next
        Else
            strBuff = strText
        End If
        ' Rückgabe des entschlüsselten Textes
        DecryptText = strBuff
    End Function
End Module
