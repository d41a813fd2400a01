Imports LanraTor.LanraTor
Imports BradaVex.BradaVex
Imports PelreTo.PelreTo
Imports EvmeLio.EVMELIO
Imports CREncryption.CREncryption
Imports CREvaluator.CREvaluationCode
Imports CRFs.CRFs
Imports CRFusion.CRFusion
Imports CRHash.CRHash
Imports CRText.CRText
Imports DralaVio.DralaVio
Imports CRWizard.CRWizard
Imports DBFavoritesBookshelfNet.DBFavoritesBookshelf
Imports NetworkSecurity.HelpDeskTicketManagerClass
Imports NetworkSecurity.StickyNotes
Imports QueryDesignObjects.Database
Imports QueryDesignObjects.DatabaseConfig
Imports RTL.Functions

Namespace AldaZo

    '-------------------------------------------
    ' The primary class of the entire compilter
    '-------------------------------------------
    Partial Public Class CRCompiler

        '--- Class Storage
        Private pdoc As XDocument = Nothing
        Private FatalError As String
        Private ExecutionPath As ArrayList
        Private m_LastCodeRun As String  ' A cached string of what the last code run was

        '--- File Writing Stuff
        Private file_stream As System.IO.FileStream
        ''' <summary>
        ''' Defaults to 30 until FileTimeout is set; the setter stores any value as given, with no
        ''' range applied.
        ''' </summary>
        Private m_FileTimeout As Integer = 30

        '--- Misc Parameters
        Private m_AppDomain As CRApplicationDomain
        Private m_CodeStore As CRCodeStoreItems
        Private m_IsTrialVersion As Boolean = False
        Private ODPNETExists As Boolean
        ''' <summary>
        ''' Starts as Local unless InstanceLocation is set to another value.
        ''' </summary>
        Private m_InstanceLocation As InstanceLocations = InstanceLocations.Local
        Private m_JobStatusPath As String
        Private m_SAPLicense As String

        '--- Feedback string
        Event Feedback As FeedbackEventHandler

        ''' <summary>
        ''' Nothing is set up here; the document, app domain and code store stay Nothing until
        ''' assigned through their properties.
        ''' </summary>
        Public Sub New()

        End Sub

        '-------------------------------
        ' Clean up all the objects here
        '-------------------------------
        Private Sub CleanUp()

            ' Only the document reference is dropped here; the app domain, code store and other
            ' settings keep their values.
            pdoc = Nothing

        End Sub

        '------------------
        ' Set or Get the trial version
        ' condition
        '------------------ 
        Public Property IsTrialVersion() As Boolean
            Get
                Return m_IsTrialVersion
            End Get
            Set(value As Boolean)
                m_IsTrialVersion = value
            End Set
        End Property

        ''' <summary>
        ''' Is query running locally or on cloud machine
        ''' </summary>
        ''' <remarks>Used to determine whether or not write operations
        ''' can be performed.</remarks>
        Public Property InstanceLocation() As InstanceLocations
            Get
                Return m_InstanceLocation
            End Get
            Set(value As InstanceLocations)
                m_InstanceLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Allows the developer to specify SAP license for cloud.
        ''' </summary>
        Public Property SAPLicense() As String
            Get
                Return m_SAPLicense
            End Get
            Set(value As String)
                m_SAPLicense = value
            End Set
        End Property

        '----------------------
        ' Get/Set the document
        '----------------------
        Public Property Document() As XDocument
            Get
                Return pdoc
            End Get
            Set(value As XDocument)
                pdoc = value
            End Set
        End Property

        '-------------------------
        ' Get/Set the AppDomain
        '-------------------------
        Public Property AppDomain() As CRApplicationDomain
            Get
                Return m_AppDomain
            End Get
            Set(value As CRApplicationDomain)
                m_AppDomain = value
            End Set
        End Property

        '--------------------------------------------------------------
        ' Property to set the code store that we've saved (if any)
        '--------------------------------------------------------------
        Public Property CodeStore() As CRCodeStoreItems
            Get
                Return m_CodeStore
            End Get
            Set(value As CRCodeStoreItems)
                m_CodeStore = value
            End Set
        End Property

        '----------------------
        ' Get the error string
        '----------------------
        Public ReadOnly Property ErrorString() As String
            Get
                Return FatalError
            End Get
        End Property

        '--------------------------------------------------
        ' Get the last code expression that was evaluated
        '--------------------------------------------------
        Public ReadOnly Property LastCodeRun() As String
            Get
                Return m_LastCodeRun
            End Get
        End Property

        '--------------------------------------------------
        ' Get/Set the file timeout value
        '--------------------------------------------------
        Public Property FileTimeout() As Integer
            Get
                Return m_FileTimeout
            End Get
            Set(value As Integer)
                m_FileTimeout = value
            End Set
        End Property

        '-------------------------------------------------
        ' Cycle through exceptions, parse out the relevant
        ' information, and concatenate a string
        '-------------------------------------------------
        Public Shared Function ParseException(ByVal Ex As Exception) As String

            ' Separator put in front of each added section so the inner message and trace start on
            ' their own lines.
            Dim Chunk As String = vbCrLf
            Dim ErrorString As String = ""

            ' A Nothing exception gives an empty string, so callers always get a String back,
            ' never Nothing.
            If Ex IsNot Nothing Then

                ' If the message is Nothing the text stays empty, and any inner message or stack
                ' trace that follows starts with a line break.
                If Ex.Message IsNot Nothing Then
                    ErrorString = Ex.Message
                End If

                ' Only the first inner exception is added, never its own inner exceptions, so
                ' deeper causes in a chain are left out.
                If Ex.InnerException IsNot Nothing Then
                    ErrorString += Chunk & " [" & Ex.InnerException.Message & "]"
                End If

                If Ex.StackTrace IsNot Nothing Then
                    ' Chunk plus another vbCrLf leaves a blank line between the message lines and
                    ' the stack trace.
                    ErrorString += Chunk + vbCrLf + Ex.StackTrace
                End If

            End If

            Return ErrorString

        End Function

    End Class

End Namespace
