Imports System.Xml

''' <summary>
''' Sets values in the appSettings section of this program's own .config file. Values set through
''' the default property are written when SaveFile is called; a key not yet in the file is added.
''' </summary>
Public Class AppSettingsWriter

    Private m_ConfigFile As String
    Private m_Doc As XmlDocument

    Public Sub New()
        m_ConfigFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        m_Doc = New XmlDocument
        If IO.File.Exists(m_ConfigFile) Then
            m_Doc.Load(m_ConfigFile)
        Else
            m_Doc.LoadXml("<?xml version=""1.0"" encoding=""utf-8""?><configuration />")
        End If
    End Sub

    Default Public WriteOnly Property Item(ByVal Key As String) As String
        Set(ByVal Value As String)
            Dim Settings As XmlElement = Nothing
            Dim Entry As XmlElement = Nothing
            Dim Node As XmlNode

            For Each Node In m_Doc.DocumentElement.ChildNodes
                If Node.NodeType = XmlNodeType.Element AndAlso Node.Name = "appSettings" Then
                    Settings = CType(Node, XmlElement)
                    Exit For
                End If
            Next
            If Settings Is Nothing Then
                Settings = m_Doc.CreateElement("appSettings")
                m_Doc.DocumentElement.AppendChild(Settings)
            End If

            For Each Node In Settings.ChildNodes
                If Node.NodeType = XmlNodeType.Element AndAlso Node.Name = "add" AndAlso CType(Node, XmlElement).GetAttribute("key") = Key Then
                    Entry = CType(Node, XmlElement)
                    Exit For
                End If
            Next
            If Entry Is Nothing Then
                Entry = m_Doc.CreateElement("add")
                Entry.SetAttribute("key", Key)
                Settings.AppendChild(Entry)
            End If

            If Value Is Nothing Then Value = ""
            Entry.SetAttribute("value", Value)
        End Set
    End Property

    Public Sub SaveFile()
        m_Doc.Save(m_ConfigFile)
    End Sub

End Class
