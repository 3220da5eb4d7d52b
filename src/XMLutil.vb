' Wraps an XmlDocument, created empty by the constructor, in a public field.
Imports System.Xml
Imports System.Windows.Forms
Module XMLutil
 Public Class XMLutility
    Public XMLdoc As XmlDocument
    Public Sub New()
        XMLdoc = New XmlDocument
    End Sub
End Class  

End Module
