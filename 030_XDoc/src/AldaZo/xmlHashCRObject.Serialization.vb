' Carries the settings of a hash object as public fields and moves them through binary
' serialization under keys equal to the field names. The reading constructor tries each key
' separately, so a missing or unreadable entry resets only its own field. Strings fall back to
' Nothing, except the date-time format, which gets an empty string. Numbers fall back to 0, and
' enumerations to their zero value.
Imports CRFs.CRStructure
Imports CRHash.CRHashTables
Imports System.Drawing.Design
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    <Serializable()> Public Class xmlHashCRObject
        Implements ISerializable

        Public m_PathAndFilename As String

        Public m_Path As String
        Public m_Filename As String

        Public m_ServerWaitTime As Integer

        Public m_ReadAmount As Long

        ''' <summary>
        ''' The enumeration fields are written as enum values, then read back as Integer and cast to
        ''' their enum type.
        ''' </summary>
        Public m_HashEncoding As HashCRObjectIcon.HashEncodingTypes
        Public m_CaseType As CRHashTable.HashTypes

        Public m_Action As HashCRObjectIcon.HASHActions

        Public m_DateTimeFormat As String

        Public Sub New()
        End Sub

#Region " Serialization "

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_PathAndFilename = info.GetValue("m_PathAndFilename", GetType(String))
            Catch
                m_PathAndFilename = Nothing
            End Try
            Try
                m_Path = info.GetValue("m_Path", GetType(String))
            Catch
                m_Path = Nothing
            End Try
            Try
                m_Filename = info.GetValue("m_Filename", GetType(String))
            Catch
                m_Filename = Nothing
            End Try
            Try
                m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
            Catch
                m_ServerWaitTime = 0
            End Try
            Try
                ' Read as Long, so the read amount keeps the full 64-bit range; a missing entry
                ' gives 0.
                m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
            Catch
                m_ReadAmount = 0
            End Try
            Try
                m_HashEncoding = CType(info.GetValue("m_HashEncoding", GetType(Integer)), HashCRObjectIcon.HashEncodingTypes)
            Catch
                ' Assigning Nothing to an enumeration gives its zero value, not a null.
                m_HashEncoding = Nothing
            End Try
            Try
                m_CaseType = CType(info.GetValue("m_CaseType", GetType(Integer)), CRHashTable.HashTypes)
            Catch
                m_CaseType = Nothing
            End Try
            Try
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), HashCRObjectIcon.HASHActions)
            Catch
                m_Action = Nothing
            End Try
            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch
                m_DateTimeFormat = ""
            End Try
        End Sub


        ''' <summary>
        ''' Writes every field, including strings that are Nothing, so the reading constructor finds
        ''' each key present.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_PathAndFilename", m_PathAndFilename)

            info.AddValue("m_Path", m_Path)
            info.AddValue("m_Filename", m_Filename)

            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)

            info.AddValue("m_ReadAmount", m_ReadAmount)

            info.AddValue("m_HashEncoding", m_HashEncoding)
            info.AddValue("m_CaseType", m_CaseType)

            info.AddValue("m_Action", m_Action)

            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
        End Sub

#End Region

    End Class

End Namespace
