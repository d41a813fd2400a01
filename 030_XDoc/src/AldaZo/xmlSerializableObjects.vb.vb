Option Strict Off
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.Runtime.Serialization

Namespace AldaZo
#Region "BATCHElseLogic component for this workspace."

#Region "xmlElseLogicCRObject"
	'Normally this object is used when the entire XDocument object is serialized into just the information required
	'for that object.  This class is used by the BATCHElseCRObjectIcon object when the entire XDocument is serialized.
	'This object is the sum total of the information required to reinstantiate the object.
	<Serializable()> Public Class xmlElseLogicCRObject
		Implements System.Runtime.Serialization.ISerializable
		
		'Define the serialized member variables and the defaults
		Public m_Code As String
		
		''' <summary>
		''' "Else" is also the fallback in the deserializing constructor and the value Initialize
		''' gives the icon's m_Code. Keep all three the same.
		''' </summary>
		Public Sub New()
			MyBase.New()
			m_Code = "Else"
		End Sub
		
		Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New()
			
			' Only a missing or unreadable entry falls back to "Else"; a stored Nothing loads as
			' Nothing.
			Try
				m_Code = CStr(info.GetValue("m_Code", GetType(String)))
			Catch ex As System.Exception
				m_Code = "Else"
			End Try
			
		End Sub
		
		Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
			info.AddValue("m_Code", m_Code)
		End Sub
		
	End Class
#End Region
	
#End Region
End Namespace
