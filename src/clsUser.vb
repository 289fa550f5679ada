Imports System.Data
Imports System.IO

''' <summary>
''' Klasse zur Benutzerverwaltung
''' </summary>
Public Class clsUser

    ''' <summary>
    ''' Neue Benutzerdatenbank erstellen.
    ''' DocRetUsers.xml 
    ''' Default-User selber eintragen.
    ''' </summary>
    Public Sub create_usertable(ByVal username As String)
        Dim dsUsers As New DataSet
        Dim Row As DataRow

        ' Benutzertabelle erstellen.
        ' Den ersten Benutzer vorbelegen.
        dsUsers.Tables.Add("Users")

        dsUsers.Tables(0).Columns.Add("TGNummer")
        dsUsers.Tables(0).Columns.Add("Rolle")
        dsUsers.Tables(0).Columns.Add("EDOKA_MA_Nr")

        Row = dsUsers.Tables(0).NewRow
        Row.Item(0) = EncryptText(username, "Selbstanzeigen")
        Row.Item(1) = 1             'Supervisor
        Row.Item(2) = 0             'Defaultbenutzer

        dsUsers.Tables(0).Rows.Add(Row)

        ' Speichern in einer XML-Datei.
        dsUsers.WriteXml(ApplicationPath() & "\DocRetUsers.xml")

    End Sub

    ''' <summary>
    ''' Benutzerprüfung.
    ''' </summary>
    ''' <param name="user"></param>
    ''' <returns></returns>
    Public Function check_user(ByVal user As String) As Boolean

        Dim passwort As String

        ' Datei nicht vorhanden? Benutzerdatenbank erstellen.
        If Not File.Exists(ApplicationPath() & "\DocRetUsers.xml") Then
            MsgBox("User-Datenbank ist nicht vorhanden und wird neu erstellt", MsgBoxStyle.Critical)

            ' Beim Anlegen der ersten Datenbank muss man zur Sicherheit ein Passwort eingeben.
            ' Es steht in der Einstellung Einrichtungspasswort (PluginDocRetrival.dll.config).
            passwort = InputBox("Geben Sie das Passwort ein:")
            If Not passwort.Equals(ConfigurationManager.OpenExeConfiguration(GetType(clsUser).Assembly.Location).AppSettings.Settings("Einrichtungspasswort")?.Value) Then
                Return (False)
            Else
                create_usertable(user)
                Return (False)
            End If
        End If

        ' Datei mit Usern vorhanden.
        ' Überprüfen, ob der angemeldete User gefunden wird.
        Userdata.ReadXml(ApplicationPath() & "\DocRetUsers.xml")

        ' Stammdaten entschlüsseln
        For Each r As DataRow In Userdata.Tables(0).Rows
            r(0) = DecryptText(r(0).ToString, "Selbstanzeigen")
        Next

        ' UserRechte begrenzen.
        UserRechte = -1
        For Each row As DataRow In Userdata.Tables(0).Rows
            If UCase(user) = UCase(row(0)) Then
                If row(1) = 1 Then
                    UserRechte = 1
                Else
                    UserRechte = 0
                End If
                Mitarbeiternr = row(2)
                tgnummer = user
                Exit For
            End If
        Next

        ' Keine Berechtigung.
        If UserRechte = -1 Then
            MsgBox("Sie sind nicht berechtig, die Applikation zu verwenden.", MsgBoxStyle.Exclamation)
            Return (False)
        Else
            Return (True)
        End If
    End Function
End Class
