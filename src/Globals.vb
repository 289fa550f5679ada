Imports System.IO
Imports System.Reflection

Module Globals
    ''' Globale Variablen
    Public Userdata As New DataSet
    ''' <summary>
    ''' Starts at -1 until other code assigns a value.
    ''' </summary>
    Public UserRechte As Integer = -1
    Public Mitarbeiternr As String
    Public tgnummer As String
    Public DefaultExtension As Integer = 0

    ''' <summary>
    ''' Pfad der Anwendung
    ''' </summary>
    ''' <returns></returns>
    Public Function ApplicationPath() As String
        ' Takes the folder of the entry assembly and appends a backslash, so callers can append a
        ' file name directly.
        Return Path.GetDirectoryName(Assembly.GetEntryAssembly.Location) & "\"
    End Function

End Module
