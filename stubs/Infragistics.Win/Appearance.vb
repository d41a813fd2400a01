' Stand-in (not the vendor's code): the appearance object of Infragistics.Win, written from the
' project's calls. It is a plain bag of settings; the controls of the stand-in read it when they
' draw (colours, bold/italic font, alignment, image).
Imports System.ComponentModel

Namespace Infragistics.Win

    ''' <summary>Font settings of an appearance.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class FontData
        Public Property Bold As DefaultableBoolean = DefaultableBoolean.Default
        Public Property Italic As DefaultableBoolean = DefaultableBoolean.Default
        Public Property Underline As DefaultableBoolean = DefaultableBoolean.Default
        Public Property Strikeout As DefaultableBoolean = DefaultableBoolean.Default
        Public Property Name As String = Nothing
        Public Property SizeInPoints As Single = 0

        ''' <summary>True when any setting differs from the default.</summary>
        Public ReadOnly Property ShouldApply As Boolean
            Get
                Return Bold <> DefaultableBoolean.Default OrElse Italic <> DefaultableBoolean.Default OrElse
                    Underline <> DefaultableBoolean.Default OrElse Strikeout <> DefaultableBoolean.Default OrElse
                    Not String.IsNullOrEmpty(Name) OrElse SizeInPoints > 0
            End Get
        End Property

        ''' <summary>The font these settings make from a base font.</summary>
        Public Function CreateFont(ByVal baseFont As Font) As Font
            If baseFont Is Nothing Then baseFont = Control.DefaultFont
            If Not ShouldApply Then Return baseFont
            Dim style As FontStyle = baseFont.Style
            style = Apply(style, FontStyle.Bold, Bold)
            style = Apply(style, FontStyle.Italic, Italic)
            style = Apply(style, FontStyle.Underline, Underline)
            style = Apply(style, FontStyle.Strikeout, Strikeout)
            Dim family As String = If(String.IsNullOrEmpty(Name), baseFont.FontFamily.Name, Name)
            Dim size As Single = If(SizeInPoints > 0, SizeInPoints, baseFont.SizeInPoints)
            Try
                Return New Font(family, size, style, GraphicsUnit.Point)
            Catch ex As ArgumentException
                Return New Font(baseFont, style)
            End Try
        End Function

        Private Shared Function Apply(ByVal style As FontStyle, ByVal flag As FontStyle, ByVal value As DefaultableBoolean) As FontStyle
            Select Case value
                Case DefaultableBoolean.True : Return style Or flag
                Case DefaultableBoolean.False : Return style And Not flag
                Case Else : Return style
            End Select
        End Function
    End Class

    ''' <summary>Colours, gradient, font, alignment and image settings shared by the controls.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class Appearance
        Private ReadOnly m_FontData As New FontData()

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Key As String
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackColorDisabled As Color = Color.Empty
        Public Property BackColorDisabled2 As Color = Color.Empty
        Public Property BackColorAlpha As Alpha = Alpha.Default
        Public Property BackGradientStyle As GradientStyle = GradientStyle.Default
        Public Property BackGradientAlignment As GradientAlignment = GradientAlignment.Default
        Public Property ForeColor As Color = Color.Empty
        Public Property ForeColorDisabled As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderAlpha As Alpha = Alpha.Default
        Public Property AlphaLevel As Short = 0
        ''' <summary>An Image, an Icon or an image index (files set it from resources, Option Strict On).</summary>
        Public Property Image As Object
        Public Property ImageAlpha As Alpha = Alpha.Default
        Public Property ImageBackground As Image
        Public Property ImageBackgroundStyle As ImageBackgroundStyle = ImageBackgroundStyle.Default
        Public Property TextHAlign As HAlign = HAlign.Default
        Public Property TextVAlign As VAlign = VAlign.Default
        Public Property TextTrimming As TextTrimming = TextTrimming.Default

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property FontData As FontData
            Get
                Return m_FontData
            End Get
        End Property

        ''' <summary>The horizontal alignment as its name ("Left", "Center", "Right").</summary>
        Public Property TextHAlignAsString As String
            Get
                Return TextHAlign.ToString()
            End Get
            Set(ByVal value As String)
                If String.IsNullOrEmpty(value) Then
                    TextHAlign = HAlign.Default
                Else
                    TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
                End If
            End Set
        End Property

        ''' <summary>The appearance's image as a drawable Image (Nothing when it holds none).</summary>
        Public Function GetImage(ByVal images As ImageList) As Image
            If TypeOf Image Is Image Then Return CType(Image, Image)
            If TypeOf Image Is Icon Then Return CType(Image, Icon).ToBitmap()
            If images IsNot Nothing AndAlso TypeOf Image Is Integer Then
                Dim i As Integer = CInt(Image)
                If i >= 0 AndAlso i < images.Images.Count Then Return images.Images(i)
            End If
            Return Nothing
        End Function

        ''' <summary>The ContentAlignment matching TextHAlign/TextVAlign (MiddleLeft where unset).</summary>
        Public Function GetContentAlignment(ByVal fallback As ContentAlignment) As ContentAlignment
            Dim h As HAlign = TextHAlign
            Dim v As VAlign = TextVAlign
            If h = HAlign.Default AndAlso v = VAlign.Default Then Return fallback
            If h = HAlign.Default Then h = HAlign.Left
            If v = VAlign.Default Then v = VAlign.Middle
            Dim baseValue As Integer
            Select Case v
                Case VAlign.Top : baseValue = ContentAlignment.TopLeft
                Case VAlign.Bottom : baseValue = ContentAlignment.BottomLeft
                Case Else : baseValue = ContentAlignment.MiddleLeft
            End Select
            Select Case h
                Case HAlign.Center : baseValue *= 2
                Case HAlign.Right : baseValue *= 4
            End Select
            Return CType(baseValue, ContentAlignment)
        End Function

        ''' <summary>Copies the settings that are set here onto another appearance.</summary>
        Public Sub MergeInto(ByVal target As Appearance)
            If target Is Nothing Then Return
            If Not BackColor.IsEmpty Then target.BackColor = BackColor
            If Not BackColor2.IsEmpty Then target.BackColor2 = BackColor2
            If Not ForeColor.IsEmpty Then target.ForeColor = ForeColor
            If Not BorderColor.IsEmpty Then target.BorderColor = BorderColor
            If BackGradientStyle <> GradientStyle.Default Then target.BackGradientStyle = BackGradientStyle
            If TextHAlign <> HAlign.Default Then target.TextHAlign = TextHAlign
            If TextVAlign <> VAlign.Default Then target.TextVAlign = TextVAlign
            If TextTrimming <> TextTrimming.Default Then target.TextTrimming = TextTrimming
            If Image IsNot Nothing Then target.Image = Image
            If FontData.Bold <> DefaultableBoolean.Default Then target.FontData.Bold = FontData.Bold
            If FontData.Italic <> DefaultableBoolean.Default Then target.FontData.Italic = FontData.Italic
            If FontData.Underline <> DefaultableBoolean.Default Then target.FontData.Underline = FontData.Underline
            If Not String.IsNullOrEmpty(FontData.Name) Then target.FontData.Name = FontData.Name
            If FontData.SizeInPoints > 0 Then target.FontData.SizeInPoints = FontData.SizeInPoints
        End Sub

        ''' <summary>Fills a rectangle with the back colour (and a two-colour gradient where set).</summary>
        Public Sub DrawBackground(ByVal g As Graphics, ByVal bounds As Rectangle)
            If BackColor.IsEmpty OrElse bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
            If BackColor2.IsEmpty OrElse BackGradientStyle = GradientStyle.Default OrElse BackGradientStyle = GradientStyle.None Then
                Using b As New SolidBrush(BackColor)
                    g.FillRectangle(b, bounds)
                End Using
            Else
                Dim mode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
                Select Case BackGradientStyle
                    Case GradientStyle.Horizontal, GradientStyle.HorizontalBump : mode = Drawing2D.LinearGradientMode.Horizontal
                    Case GradientStyle.ForwardDiagonal, GradientStyle.DiagonalForward : mode = Drawing2D.LinearGradientMode.ForwardDiagonal
                    Case GradientStyle.BackwardDiagonal : mode = Drawing2D.LinearGradientMode.BackwardDiagonal
                End Select
                Using b As New Drawing2D.LinearGradientBrush(bounds, BackColor, BackColor2, mode)
                    g.FillRectangle(b, bounds)
                End Using
            End If
        End Sub
    End Class

End Namespace
