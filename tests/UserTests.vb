''' <summary>
''' Tests der Benutzerprüfung, wie die Anwendung sie aufruft.
''' </summary>
Public Class UserTests
    Implements IDisposable

    ''' <summary>
    ''' The user table lives in the application directory; the constructor and Dispose delete it so
    ''' that every test starts without one and leaves none behind.
    ''' </summary>
    Private ReadOnly Datei As String = ApplicationPath() & "DocRetUsers.xml"
    Private ReadOnly Dialoge As New List(Of String)

    Public Sub New()
        File.Delete(Datei)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Datei)
    End Sub

    ''' <summary>
    ''' check_user aufrufen; die Dialoge dieses Aufrufs merken, Eingaben der Reihe nach eintragen und bestätigen.
    ''' </summary>
    Private Function Pruefen(ByVal user As String, ParamArray eingaben() As String) As Boolean
        ' check_user blocks on modal dialogs, and their message loop still raises this Timer's
        ' Tick, so every 100 ms the handler can fill in and confirm whatever dialog is open.
        Dim uhr As New Timer With {.Interval = 100}
        Dialoge.Clear()
        AddHandler uhr.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToArray()
                    Dim box = f.Controls.OfType(Of TextBox).FirstOrDefault()
                    ' The index is the dialog count before this one minus one. The first test
                    ' shows a message and then an input box, so the box gets eingaben(0).
                    If box IsNot Nothing Then box.Text = eingaben(Dialoge.Count - 1)
                    Dialoge.Add(If(box Is Nothing, "Meldung", "Eingabe"))
                    ' Confirming closes the dialog so that check_user can go on.
                    f.AcceptButton.PerformClick()
                Next
            End Sub
        uhr.Start()
        Pruefen = New clsUser().check_user(user)
        uhr.Dispose()
    End Function

    <Fact>
    Public Sub ErsteVerwendungLegtSupervisorAn()
        Assert.False(Pruefen("Tg123", "edokatools"))
        Assert.Equal({"Meldung", "Eingabe"}, Dialoge)
        Dim ds As New DataSet
        ds.ReadXml(Datei)
        Dim row = ds.Tables(0).Rows(0)
        ' The user name must not appear in plain text in the file.
        Assert.DoesNotContain("Tg123", File.ReadAllText(Datei))
        ' The first user created gets "1" in column 1 and "0" in column 2.
        Assert.Equal({"1", "0"}, {row(1), row(2)})

        ' Different casing still finds the stored user, and no input is needed.
        Assert.True(Pruefen("TG123"))
        Assert.Equal(1, UserRechte)
    End Sub

    <Fact>
    Public Sub FalschesPasswortLegtNichtsAn()
        Assert.False(Pruefen("Tg123", "falsch"))
        Assert.False(File.Exists(Datei))
        Assert.False(Pruefen("Tg123", ""))
        Assert.False(File.Exists(Datei))

        ' Geänderte Einstellung: das bisherige Passwort gilt nicht mehr.
        Dim einstellung = GetType(clsUser).Assembly.Location & ".config"
        Dim text = File.ReadAllText(einstellung)
        ' The expected password is read from the assembly's config file. Finally restores it for
        ' the other tests.
        File.WriteAllText(einstellung, text.Replace("edokatools", "anders"))
        Try
            Assert.False(Pruefen("Tg123", "edokatools"))
            Assert.False(File.Exists(Datei))
        Finally
            File.WriteAllText(einstellung, text)
        End Try
    End Sub

    <Fact>
    Public Sub VorhandeneDateiSetztRechte()
        Call New clsUser().create_usertable("Meier")
        Dim ds As New DataSet
        ds.ReadXml(Datei)
        ds.Tables(0).Rows(0)(1) = "0"
        ds.Tables(0).Rows(0)(2) = "4711"
        ds.WriteXml(Datei)

        ' A lookup that differs only in case fills UserRechte, Mitarbeiternr and tgnummer from the
        ' row without any dialog.
        Assert.True(Pruefen("meier"))
        Assert.Equal(0, UserRechte)
        Assert.Equal("4711", Mitarbeiternr)
        Assert.Equal("meier", tgnummer)
        Assert.Empty(Dialoge)

        ' An unknown user gets one message and rights -1.
        Assert.False(Pruefen("Huber"))
        Assert.Equal({"Meldung"}, Dialoge)
        Assert.Equal(-1, UserRechte)
    End Sub

    <Fact>
    Public Sub VerschluesselungGibtTextZurueck()
        Dim geheim = EncryptText("Tg123", "Selbstanzeigen")
        Assert.NotEqual("Tg123", geheim)
        Assert.Equal("Tg123", DecryptText(geheim, "Selbstanzeigen"))
        ' An empty key returns the text unchanged.
        Assert.Equal("Tg123", EncryptText("Tg123", ""))
    End Sub
End Class
