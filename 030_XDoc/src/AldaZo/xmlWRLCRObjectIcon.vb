Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Saved settings of a Retail Link step. Each field is written by name in GetObjectData and
    ''' read back by the same name in the serialization constructor, so the two key lists must
    ''' stay identical.
    ''' </summary>
    <Serializable()> Public Class xmlWRLCRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_Execute As WRLCRObjectIcon.WRLRuntimes
        Public m_ExecutionOrder As Integer

        Public Sub New()
            ' Needed for the XMLSerializer
        End Sub

        ''' <summary>
        ''' Each key is read in its own Try, so a key missing from older saved data only resets that
        ''' one field to its default and the rest still load.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try
            Try
                m_Execute = CType(info.GetValue("m_Execute", GetType(Integer)), WRLCRObjectIcon.WRLRuntimes)
            Catch ex As Exception
                m_Execute = WRLCRObjectIcon.WRLRuntimes.BeforeJob
            End Try
            Try
                m_ExecutionOrder = CInt(info.GetValue("m_ExecutionOrder", GetType(Integer)))
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_Execute", m_Execute)
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
        End Sub

    End Class

End Namespace
