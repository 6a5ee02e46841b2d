' Stand-in for Microsoft.WindowsCE.Forms.Notification, the phone's notification bubble, which this
' machine lacks. It holds the members that the agent uses; while visible it prints its caption and
' text to standard output whenever the text changes, so a run shows its stages.
Namespace Global.Microsoft.WindowsCE.Forms

    Public Class Notification
        Inherits System.ComponentModel.Component

        Public Icon As System.Drawing.Icon
        Public Caption As String = ""
        Public InitialDuration As Integer
        Private mText As String = ""
        Private mVisible As Boolean = False

        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                If value <> mText Then
                    mText = value
                    If mVisible Then Console.WriteLine(Caption & ": " & mText)
                End If
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                If value And Not mVisible Then Console.WriteLine(Caption & ": " & mText)
                mVisible = value
            End Set
        End Property

    End Class

End Namespace
