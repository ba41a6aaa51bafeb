' Picks a language resource from the current culture, splits it into lines and stores each line as
' a label text in TXT_LABEL, indexed from 1.
Imports System.Globalization
Module Module1
    ''' <summary>
    ''' Holds indices 0 to 50; index 0 stays empty, so the resource must hold at most 50 lines.
    ''' </summary>
    Public TXT_LABEL(50) As String

    Public Sub Select_language()
        Dim manager_language As String
        Dim lingua() As String
        Dim i As Integer

        Select Case CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName
            Case "ENG"
                manager_language = My.Resources.dizionario_ENG.ToString
            Case "ITA"
                manager_language = My.Resources.dizionario_ITA.ToString
            Case "DEU"
                manager_language = My.Resources.dizionario_GER.ToString
            Case "ESP", "ESN", "ESM"
                manager_language = My.Resources.dizionario_SPA.ToString
            Case "FRA"
                manager_language = My.Resources.dizionario_FR.ToString
            Case Else
                manager_language = My.Resources.dizionario_ENG.ToString
        End Select

        ' Converting vbCrLf to Char keeps only the carriage return, so the split leaves a line
        ' feed on the lines that follow.
        lingua = manager_language.Split(CType(vbCrLf, Char))
        For i = 0 To lingua.Length - 1
            lingua(i) = lingua(i).Replace(vbLf, "")
            TXT_LABEL(i + 1) = lingua(i)
        Next

    End Sub
End Module
