Imports System.IO
Imports System.Xml
Public Class CSysXML
    Private mXmlDoc As New XmlDocument
    Public XmlFile As String
    Public Sub New(ByVal cFile As String)
        Dim aSW As StreamWriter

        ' If the file is missing, a gb2312 skeleton with empty Server/Url and Update/Files
        ' elements is written first, so Load always has a document to parse.
        If Not FileIO.FileSystem.FileExists(cFile) Then
            aSW = New StreamWriter(cFile, False, System.Text.Encoding.GetEncoding("gb2312"))
            aSW.WriteLine("<?xml version=""1.0"" encoding=""gb2312""?>")
            aSW.WriteLine("<DownFile>")
            aSW.WriteLine("  <Server>")
            aSW.WriteLine("    <Url></Url>")
            aSW.WriteLine("  </Server>")
            aSW.WriteLine("  <Update>")
            aSW.WriteLine("    <Files></Files>")
            aSW.WriteLine("  </Update>")
            aSW.WriteLine("</DownFile>")
            aSW.Close()
        End If
        XmlFile = cFile
        ' With no resolver, Load does not fetch external DTDs or entities.
        mXmlDoc.XmlResolver = Nothing
        mXmlDoc.Load(XmlFile)
    End Sub

    ''' <summary>
    ''' Finds the first element named node anywhere in the document, then its child element; any
    ''' error, such as either one being absent, returns "".
    ''' </summary>
    Public Function GetElement(ByVal node As String, ByVal element As String) As String
        On Error GoTo L0
        GetElement = mXmlDoc.SelectSingleNode("//" & node).SelectSingleNode(element).InnerText
        Exit Function
L0:
        GetElement = ""
    End Function

    ''' <summary>
    ''' Sets the child's text and saves the whole document to XmlFile; any error returns False.
    ''' </summary>
    Public Function SaveElement(ByVal node As String, ByVal element As String, ByVal val As String) As Boolean
        On Error GoTo L0
        mXmlDoc.SelectSingleNode("//" & node).SelectSingleNode(element).InnerText = val
        mXmlDoc.Save(XmlFile)
        SaveElement = True
        Exit Function
L0:
        SaveElement = False
    End Function
End Class
