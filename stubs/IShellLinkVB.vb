' Stand-in for the IShellLinkVB type library (Windows only): IPersistFileVB, with the one member
' that htmleditocx calls. mshtml.HTMLDocument implements it.
Namespace IShellLinkVB
    Public Interface IPersistFileVB
        ''' <summary>Writes the document to pszFileName; fRemember makes that file its URL.</summary>
        Sub Save(ByVal pszFileName As String, ByVal fRemember As Boolean)
    End Interface
End Namespace
