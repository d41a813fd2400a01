' Holds a set of command, timing, file location, FTP, mail, query and exclusion settings and
' controls its own serialization through ISerializable. GetObjectData writes each public field
' under a key equal to the field's name, and the deserialization constructor reads the same keys
' back one at a time. Each read sits in its own Try block, so a missing or unreadable value falls
' back to a default instead of aborting the whole object. This lets streams that lack some of the
' fields still load.
Imports XDoc.AldaZo.DataBeaconCRObjectIcon

Namespace AldaZo

    <Serializable()> _
    Public Class xmlDataBeaconCRObject
        Implements Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Called by the formatter during deserialization. SerializationInfo.GetValue throws when a
        ''' key is absent, so each Catch supplies that field's fallback: an empty string for text, 0
        ''' for numbers, and a fresh instance for object fields.
        ''' </summary>
        Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            Dim tempWaitType As Integer

            Try
                m_Command = info.GetValue("m_Command", GetType(String))
            Catch ex As Exception
                m_Command = ""
            End Try

            Try
                m_CommandLineArgs = info.GetValue("m_CommandLineArgs", GetType(String))
            Catch ex As Exception
                m_CommandLineArgs = ""
            End Try

            Try
                m_Timeout = info.GetValue("m_Timeout", GetType(Integer))
            Catch ex As Exception
                m_Timeout = 0
            End Try

            Try
                m_Tail = info.GetValue("m_Tail", GetType(Integer))
            Catch ex As Exception
                m_Tail = 0
            End Try

            Try
                ' The stored enum is read as an Integer and cast back to DataBeaconRuntimes; if
                ' the read fails, the runtime falls back to AfterJob.
                m_Runtime = CType(info.GetValue("m_Runtime", GetType(Integer)), DataBeaconRuntimes)
            Catch ex As Exception
                m_Runtime = DataBeaconRuntimes.AfterJob
            End Try

            Try
                m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try

            Try
                ' The value is read into a temporary Integer and then cast; if either step fails,
                ' the wait type becomes Wait.
                tempWaitType = info.GetValue("m_WaitType", GetType(Integer))
                m_WaitType = CType(tempWaitType, DataBeaconWaitTypes)
            Catch ex As Exception
                m_WaitType = DataBeaconWaitTypes.Wait
            End Try

            Try
                m_BuilderLocation = info.GetValue("m_BuilderLocation", GetType(String))
            Catch ex As Exception
                m_BuilderLocation = ""
            End Try

            Try
                m_ProfileLocation = info.GetValue("m_ProfileLocation", GetType(String))
            Catch ex As Exception
                m_ProfileLocation = ""
            End Try

            Try
                m_WatermarkLocation = info.GetValue("m_WatermarkLocation", GetType(String))
            Catch ex As Exception
                m_WatermarkLocation = ""
            End Try

            Try
                m_AdditionalProperties = info.GetValue("m_AdditionalProperties", GetType(String))
            Catch ex As Exception
                m_AdditionalProperties = ""
            End Try

            Try
                m_SimpleFTP = New SimpleFTPInfo
                m_SimpleFTP = CType(info.GetValue("m_SimpleFTP", GetType(SimpleFTPInfo)), SimpleFTPInfo)

                ' GetValue can return Nothing when Nothing was serialized. This check, together
                ' with the Catch, means the SimpleFTP, QBE, Excludes and MailInfo fields of a
                ' deserialized instance are never Nothing.
                If m_SimpleFTP Is Nothing Then m_SimpleFTP = New SimpleFTPInfo
            Catch ex As Exception
                m_SimpleFTP = New SimpleFTPInfo
            End Try

            Try
                m_CubeFileOutputName = info.GetValue("m_CubeFileOutputName", GetType(String))
            Catch ex As Exception
                m_CubeFileOutputName = ""
            End Try

            Try
                m_QBE = New DataBeaconQBECollection
                m_QBE = CType(info.GetValue("m_QBE", GetType(DataBeaconQBECollection)), DataBeaconQBECollection)

                If m_QBE Is Nothing Then m_QBE = New DataBeaconQBECollection
            Catch ex As Exception
                m_QBE = New DataBeaconQBECollection
            End Try

            Try
                m_Excludes = New DataBeaconExcludeCollection
                m_Excludes = CType(info.GetValue("m_Excludes", GetType(DataBeaconExcludeCollection)), DataBeaconExcludeCollection)

                If m_Excludes Is Nothing Then m_Excludes = New DataBeaconExcludeCollection
            Catch ex As Exception
                m_Excludes = New DataBeaconExcludeCollection
            End Try

            Try
                m_MailInfo = New DataBeaconMailInfo
                m_MailInfo = CType(info.GetValue("m_MailInfo", GetType(DataBeaconMailInfo)), DataBeaconMailInfo)

                If m_MailInfo Is Nothing Then m_MailInfo = New DataBeaconMailInfo
            Catch ex As Exception
                m_MailInfo = New DataBeaconMailInfo
            End Try

            Try
                m_IsStandAlone = info.GetValue("m_IsStandAlone", GetType(Boolean))
            Catch ex As Exception
                ' Defaults to True, unlike the other fields, which default to empty or zero. Data
                ' without this key therefore loads as stand-alone.
                m_IsStandAlone = True
            End Try
        End Sub   'New

        ''' <summary>
        ''' The keys here must match those read in the deserialization constructor. Renaming a key
        ''' on only one side makes that field silently take its default on load instead of raising
        ''' an error.
        ''' </summary>
        Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("m_Command", m_Command)
            info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
            info.AddValue("m_Timeout", m_Timeout)
            info.AddValue("m_Tail", m_Tail)
            info.AddValue("m_Runtime", m_Runtime)
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
            info.AddValue("m_WaitType", m_WaitType)
            info.AddValue("m_BuilderLocation", m_BuilderLocation)
            info.AddValue("m_ProfileLocation", m_ProfileLocation)
            info.AddValue("m_WatermarkLocation", m_WatermarkLocation)
            info.AddValue("m_AdditionalProperties", m_AdditionalProperties)
            info.AddValue("m_SimpleFTP", m_SimpleFTP)
            info.AddValue("m_CubeFileOutputName", m_CubeFileOutputName)
            info.AddValue("m_QBE", m_QBE)
            info.AddValue("m_Excludes", m_Excludes)
            info.AddValue("m_MailInfo", m_MailInfo)
            info.AddValue("m_IsStandAlone", m_IsStandAlone)
        End Sub

        ''' <summary>
        ''' Leaves every field at its type default. Unlike a deserialized instance, the strings and
        ''' the SimpleFTP, QBE, Excludes and MailInfo objects start as Nothing and must be set
        ''' before use.
        ''' </summary>
        Sub New()
            'Do nothing
        End Sub 'New

        ''' <summary>
        ''' Fields are public and serialized by name. A new field needs both an AddValue entry and a
        ''' guarded GetValue read, or its value is lost across serialization.
        ''' </summary>
        Public m_Command As String
        Public m_CommandLineArgs As String
        Public m_Timeout As Integer
        Public m_Tail As Integer
        Public m_Runtime As DataBeaconRuntimes
        Public m_ExecutionOrder As Integer
        Public m_WaitType As DataBeaconWaitTypes
        Public m_BuilderLocation As String
        Public m_ProfileLocation As String
        Public m_WatermarkLocation As String

        Public m_AdditionalProperties As String

        ''' <summary>
        ''' Like the collection and mail fields below, this is serialized as a whole object, so its
        ''' own type must also be serializable for GetObjectData to succeed.
        ''' </summary>
        Public m_SimpleFTP As SimpleFTPInfo

        'Changes for the cube file generator
        Public m_CubeFileOutputName As String

        Public m_QBE As DataBeaconQBECollection

        Public m_Excludes As DataBeaconExcludeCollection


        Public m_MailInfo As DataBeaconMailInfo

        Public m_IsStandAlone As Boolean

    End Class 'xmlDataBeaconCRObject

End Namespace
