' Stand-in for the device's on-screen keyboard, Microsoft.WindowsCE.Forms.InputPanel, which
' exists only on the device. Enabled keeps the value it is given and raises EnabledChanged
' whenever that value changes, as showing or hiding the keyboard does there.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Private bEnabled As Boolean = False

        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return bEnabled
            End Get
            Set(ByVal value As Boolean)
                If value <> bEnabled Then
                    bEnabled = value
                    RaiseEvent EnabledChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property
    End Class

End Namespace
