Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Writes a DataClass to XML and reads it back. Under the root element every thread is a
''' Thread element and every value a Data element, each with its key in the Key attribute:
'''   &lt;config&gt;&lt;Thread Key="Home"&gt;&lt;Data Key="Text"&gt;abc&lt;/Data&gt;&lt;/Thread&gt;&lt;/config&gt;
''' Keys may be any text, so they are never used as element names. References are not saved.
''' </summary>
Public Class DataSaveLoadClass
    Private Const DEFAULT_ROOT_NAME As String = "config"
    Private Const THREAD_ELEMENT As String = "Thread"
    Private Const DATA_ELEMENT As String = "Data"
    Private Const KEY_ATTRIBUTE As String = "Key"
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '-----------------------------------------------------------------------
    Public Sub New()
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadXml       XMLファイルから読み込み
    '       Parameters  vData       格納先（既存のキーは上書き）
    '                   vFileName   ファイル名
    '                   vRootName   ルート要素名（どの名前のルートでも読む）
    '-----------------------------------------------------------------------
    Public Sub LoadXml(vData As DataClass, vFileName As String, Optional vRootName As String = "")
        Dim wDocument As New XmlDocument
        wDocument.PreserveWhitespace = True
        wDocument.Load(vFileName)
        LoadElement(vData, wDocument.DocumentElement)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveXml       XMLファイルに保存（UTF-8）
    '       Parameters  vRootName   ルート要素名（"" は config）
    '-----------------------------------------------------------------------
    Public Sub SaveXml(vData As DataClass, vFileName As String, Optional vRootName As String = "")
        Dim wSettings As XmlWriterSettings = GetWriterSettings()
        wSettings.Encoding = New UTF8Encoding(False)
        Using wWriter As XmlWriter = XmlWriter.Create(vFileName, wSettings)
            WriteDocument(wWriter, vData, vRootName)
        End Using
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadString    GetSaveString の文字列から読み込み
    '       Parameters  vOption     ルート要素名（読込時は参照しない）
    '-----------------------------------------------------------------------
    Public Sub LoadString(vData As DataClass, vString As String, vOption As String)
        Dim wDocument As New XmlDocument
        wDocument.PreserveWhitespace = True
        wDocument.LoadXml(vString)
        LoadElement(vData, wDocument.DocumentElement)
    End Sub
    '-----------------------------------------------------------------------
    '   [Function] GetSaveString    SaveXml と同じ形式の文字列（XML宣言なし）
    '       Parameters  vOption     ルート要素名（"" は config）
    '-----------------------------------------------------------------------
    Public Function GetSaveString(vData As DataClass, vOption As String) As String
        Dim wSettings As XmlWriterSettings = GetWriterSettings()
        wSettings.OmitXmlDeclaration = True
        Dim wBuilder As New StringBuilder
        Using wWriter As XmlWriter = XmlWriter.Create(wBuilder, wSettings)
            WriteDocument(wWriter, vData, vOption)
        End Using
        Return wBuilder.ToString
    End Function
    ''' <summary>
    ''' Entitize keeps CR and CRLF in values, which an XML reader would otherwise turn into LF.
    ''' </summary>
    Private Function GetWriterSettings() As XmlWriterSettings
        Dim wSettings As New XmlWriterSettings
        wSettings.Indent = True
        wSettings.NewLineHandling = NewLineHandling.Entitize
        Return wSettings
    End Function
    Private Sub WriteDocument(vWriter As XmlWriter, vData As DataClass, vRootName As String)
        Dim wRootName As String = vRootName
        If wRootName = "" Then wRootName = DEFAULT_ROOT_NAME
        vWriter.WriteStartDocument()
        vWriter.WriteStartElement(wRootName)
        WriteThread(vWriter, vData)
        vWriter.WriteEndElement()
        vWriter.WriteEndDocument()
    End Sub
    Private Sub WriteThread(vWriter As XmlWriter, vData As DataClass)
        For Each wKey As String In vData.Key
            Select Case vData.DataType(wKey)
                Case DataClass.eDataType.Thread
                    vWriter.WriteStartElement(THREAD_ELEMENT)
                    vWriter.WriteAttributeString(KEY_ATTRIBUTE, wKey)
                    WriteThread(vWriter, vData.Thread(wKey))
                    vWriter.WriteEndElement()
                Case DataClass.eDataType.Value
                    vWriter.WriteStartElement(DATA_ELEMENT)
                    vWriter.WriteAttributeString(KEY_ATTRIBUTE, wKey)
                    vWriter.WriteString(vData.DataValue(wKey))
                    vWriter.WriteEndElement()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Whitespace between elements and unknown elements are skipped.
    ''' </summary>
    Private Sub LoadElement(vData As DataClass, vElement As XmlElement)
        For Each wNode As XmlNode In vElement.ChildNodes
            If wNode.NodeType = XmlNodeType.Element Then
                Dim wElement As XmlElement = CType(wNode, XmlElement)
                Select Case wElement.Name
                    Case THREAD_ELEMENT
                        LoadElement(vData.CreateThread(wElement.GetAttribute(KEY_ATTRIBUTE)), wElement)
                    Case DATA_ELEMENT
                        vData.AddData(wElement.InnerText, wElement.GetAttribute(KEY_ATTRIBUTE))
                End Select
            End If
        Next
    End Sub
End Class
