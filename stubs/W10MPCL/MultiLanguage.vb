' Stand-in for W10MPCL's MultiLanguage: the language is chosen in the program's settings file,
' Settings.ini beside the program, and its texts stand in Language\<language>.ini.
Imports System.IO

Public Class MultiLanguage
    Public Enum LanguageType
        [Default]
    End Enum

    Friend Shared ReadOnly SettingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.ini")

    ''' <summary>The language chosen in the settings file; Default where none is.</summary>
    Public Shared ReadOnly Property CurrentLanguage As String
        Get
            Dim language As String = MyClsAccessINI.INIRead(SettingsFile, "Settings", "Language")
            Return If(language = "", LanguageType.Default.ToString, language)
        End Get
    End Property

    Private Shared Function LangText(id As Integer) As String
        Return MyClsAccessINI.INIRead(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", CurrentLanguage & ".ini"), "Text", id)
    End Function

    Public Shared Function AssemblyTitleUpdateLangText(id As Integer) As String
        Return LangText(id)
    End Function

    Public Shared Sub ComponentUpdateLangText(component As Object, id As Integer)
        component.Text = LangText(id)
    End Sub

    Public Shared Sub StringUpdateLangText(ByRef text As String, id As Integer)
        text = LangText(id)
    End Sub
End Class
