' Keeps display formats for keywords. KeyWordFormat pairs a color and a font with the keyword
' text, and KeywordCollection stores these formats in a case-insensitive hashtable keyed by
' keyword. Add writes the key onto the format, while the indexer setter stores a format without
' touching its Key.
Option Explicit On 
Option Strict On

Imports System
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Collections

Namespace ValteTia

Public Class KeyWordFormat
    Private keyFont As Font
    Private keyColor As Color
    Private keyString As String

    Public Sub New(ByVal keyColor As Color)
        Me.New(keyColor, Nothing)
    End Sub

    ''' <summary>
    ''' A Nothing font falls back to a 10-point regular generic monospace font; Key stays Nothing
    ''' until Add sets it.
    ''' </summary>
    Public Sub New(ByVal keyColor As Color, ByVal keyFont As Font)
        Me.Color = keyColor

        If keyFont Is Nothing Then
            Dim font_family As FontFamily = FontFamily.GenericMonospace
            Me.Font = New Font(font_family, 10, FontStyle.Regular)
        Else
            Me.Font = keyFont
        End If

    End Sub

    Public Property Key() As String
        Get
            Return Me.keyString
        End Get
        Set(ByVal Value As String)
            Me.keyString = Value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return Me.keyFont
        End Get
        Set(ByVal Value As Font)
            Me.keyFont = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return Me.keyColor
        End Get
        Set(ByVal Value As Color)
            Me.keyColor = Value
        End Set
    End Property
End Class

Public Class KeywordCollection

    ' This is case insensitive, unlike the normal hashtable.
    Private ht As Hashtable = CollectionsUtil.CreateCaseInsensitiveHashtable()

    Public Sub New()
    End Sub

    Public Sub Add(ByVal key As String, ByVal value As KeyWordFormat)

        If key Is Nothing Or value Is Nothing Then
            Throw New ArgumentNullException
        End If
        If key.Length = 0 Then
            Throw New ArgumentException("Missing key.")
        End If

        ' Set before inserting, so a format rejected as a duplicate still has its Key overwritten.
        value.Key = key

        ' Hashtable.Add throws on an existing key, ignoring case; the exception is swallowed, so
        ' after "If" is added, a later add of "if" keeps the first format.
        Try
            ht.Add(key, value)
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Public Function Contains(ByVal key As String) As Boolean
        Return Me.ht.Contains(key)
    End Function

    Public Sub Remove(ByVal key As String)
        Me.ht.Remove(key)
    End Sub

    Default Public Property Item(ByVal key As String) As KeyWordFormat
        Get
            ' A missing key returns Nothing rather than throwing.
            Return CType(Me.ht(key), KeyWordFormat)
        End Get
        Set(ByVal Value As KeyWordFormat)
            If Value Is Nothing Then
                Throw New ArgumentNullException
            Else
                Me.ht(key) = Value
            End If
        End Set
    End Property

    Public Property KeywordHash() As System.Collections.Hashtable
        Get
            Return Me.ht
        End Get
        Set(ByVal Value As System.Collections.Hashtable)
            ' A replacement table is used as given, so lookups then follow its own key comparison.
            Me.ht = Value
        End Set
    End Property

End Class

End Namespace
