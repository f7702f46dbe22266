' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString (VB6 compatibility
' library): a VB6 "String * n", padded with spaces or cut to n characters on assignment.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class FixedLengthString
        Private ReadOnly m_Max As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_Max = MaxChars
            m_Value = New String(ChrW(0), MaxChars)
        End Sub

        Public Property Value As String
            Get
                Return m_Value
            End Get
            Set(ByVal v As String)
                If v Is Nothing Then v = ""
                m_Value = If(v.Length >= m_Max, v.Substring(0, m_Max), v.PadRight(m_Max))
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_Value
        End Function
    End Class

End Namespace
