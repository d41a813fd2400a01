' A form that shows details of two jobs side by side so they can be compared. Each write-only
' property copies the caller's text straight into one label on the left or right half, with no
' formatting or checking. The caller fills in both sides after creating the form and before
' showing it.
Namespace AldaZo
Public Class JobViewDifferences
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#End Region

	''' <summary>
	''' Nothing is computed when the form loads, so the labels show only what the setters wrote
	''' beforehand.
	''' </summary>
	Private Sub JobViewDifferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

	End Sub

	''' <summary>
	''' There are no getters, so the form cannot hand back any value it was given.
	''' </summary>
	Public WriteOnly Property LeftServer() As String
		Set(ByVal Value As String)
			Me.lblLeftServer.Text = Value
		End Set
	End Property

	Public WriteOnly Property RightServer() As String
		Set(ByVal Value As String)
			Me.lblRightServer.Text = Value
		End Set
	End Property

    Public WriteOnly Property LeftAppDomain() As String
        Set(ByVal Value As String)
            Me.lblLeftAppDomain.Text = Value
        End Set
    End Property

    Public WriteOnly Property RightAppDomain() As String
        Set(ByVal Value As String)
            Me.lblRightAppDomain.Text = Value
        End Set
    End Property

	Public WriteOnly Property LeftJob() As String
		Set(ByVal Value As String)
			Me.lblLeftJob.Text = Value
		End Set
	End Property

	Public WriteOnly Property RightJob() As String
		Set(ByVal Value As String)
			Me.lblRightJob.Text = Value
		End Set
	End Property

	''' <summary>
	''' Save and compile times arrive as strings, so the caller decides how they are formatted.
	''' </summary>
	Public WriteOnly Property LeftLastSave() As String
		Set(ByVal Value As String)
			Me.lblLeftSave.Text = Value
		End Set
	End Property

	Public WriteOnly Property RightLastSave() As String
		Set(ByVal Value As String)
			Me.lblRightSave.Text = Value
		End Set
	End Property

	Public WriteOnly Property LeftLastCompile() As String
		Set(ByVal Value As String)
			Me.lblLeftCompile.Text = Value
		End Set
	End Property

	Public WriteOnly Property RightLastCompile() As String
		Set(ByVal Value As String)
			Me.lblRightCompile.Text = Value
		End Set
	End Property

	Public WriteOnly Property LeftStatus() As String
		Set(ByVal Value As String)
			Me.lblLeftStatus.Text = Value
		End Set
	End Property

	''' <summary>
	''' The form never compares the left and right values itself.
	''' </summary>
	Public WriteOnly Property RightStatus() As String
		Set(ByVal Value As String)
			Me.lblRightStatus.Text = Value
		End Set
	End Property

End Class
End Namespace
