Imports RalviNia
Imports System.Xml.XPath
Imports System.Management
Imports System.Xml.Serialization
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
''' <summary>
''' Main Mdi Form
''' </summary>
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

End Class
