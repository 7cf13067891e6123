' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not
' to be had here: only the members that UchkExt00 calls, written from their callers.
Imports System.Drawing

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>Module-level helpers that VB6 code reached as VB6.x.</summary>
    Public Module Support

        Private Const TwipsPerInch As Double = 1440

        ''' <summary>Formats as VB6 did: a numeric string is formatted as the number it holds.</summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If TypeOf Expression Is String AndAlso IsNumeric(Expression) Then
                Expression = CDbl(Expression)
            End If
            Return Strings.Format(Expression, Style)
        End Function

        ''' <summary>The folder of the running program, without a trailing separator.</summary>
        Public Function GetPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar, "\"c)
        End Function

        Private Function ScreenDpi() As SizeF
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return New SizeF(g.DpiX, g.DpiY)
            End Using
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X * ScreenDpi().Width / TwipsPerInch
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y * ScreenDpi().Height / TwipsPerInch
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerInch / ScreenDpi().Width
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerInch / ScreenDpi().Height
        End Function

        ''' <summary>A new font like CurrentFont with only the name changed.</summary>
        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet)
        End Function

        ''' <summary>A new font like CurrentFont with only the size (in points) changed.</summary>
        Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
            Return New Font(CurrentFont.FontFamily, Size, CurrentFont.Style, GraphicsUnit.Point, CurrentFont.GdiCharSet)
        End Function

    End Module

    ''' <summary>A string of fixed length: shorter values are padded with spaces, longer ones cut.</summary>
    Public Class FixedLengthString

        Private ReadOnly m_Length As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_Length = MaxChars
            m_Value = New String(" "c, MaxChars)
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal NewValue As String)
                If NewValue Is Nothing Then NewValue = ""
                m_Value = If(NewValue.Length >= m_Length, NewValue.Substring(0, m_Length), NewValue.PadRight(m_Length))
            End Set
        End Property

    End Class

End Namespace
