' Wraps one XML settings file. The constructor writes a default gb2312 SystemRS tree when the file
' is absent, then loads it into the shared document. Reads and writes use the text of a child
' element under the first node of that name anywhere in the tree. Each write saves the whole
' document back to XmlFile.
Imports System.IO
Imports System.Text
Public Class CSysXML
    Private mXmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
    Public XmlFile As String
    Public Sub New(ByVal cFile As String)
        On Error Resume Next
        If Not FileIO.FileSystem.FileExists(cFile) Then
            Dim fs As New StreamWriter(cFile, False, System.Text.Encoding.GetEncoding("gb2312"))
            fs.WriteLine("<?xml version=""1.0"" encoding=""gb2312""?>")
            fs.WriteLine("<SystemRS>")
            fs.WriteLine("  <IS>")
            fs.WriteLine("    <num>192.168.1.101</num>")
            fs.WriteLine("  </IS>")
            fs.WriteLine("  <Reg>")
            fs.WriteLine("    <xpath></xpath>")
            fs.WriteLine("  </Reg>")
            fs.WriteLine("  <RunVS>")
            fs.WriteLine("    <xhide>True</xhide>")
            fs.WriteLine("  </RunVS>")
            fs.WriteLine("</SystemRS>")
            fs.Close()
        End If
        XmlFile = cFile
        ' Loading after the write means a newly created file is read back with its defaults.
        mXmlDoc.Load(XmlFile)
    End Sub
    Public Function GetElement(ByVal node As String, ByVal element As String) As String
        On Error GoTo L0
        ' A missing node or element returns "" instead of raising.
        Return mXmlDoc.SelectSingleNode("//" & node).SelectSingleNode(element).InnerText
L0:
        Return ""
    End Function
    Public Function SaveElement(ByVal node As String, ByVal element As String, ByVal val As String) As Boolean
        On Error GoTo L0
        ' A missing node or element jumps to L0 and returns False, and no element is added.
        mXmlDoc.SelectSingleNode("//" & node).SelectSingleNode(element).InnerText = val
        mXmlDoc.Save(XmlFile)
        Return True
L0:
        Return False
    End Function
End Class
