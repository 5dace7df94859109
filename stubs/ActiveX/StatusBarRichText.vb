' Stand-in for the ActiveX StatusBar (AxMSComctlLib.AxStatusBar) and RichTextBox
' (AxRichTextLib.AxRichTextBox) controls: the WinForms controls of the same kind, which hold
' every member the forms use, plus the designer's OcxState and ISupportInitialize.
Imports System.ComponentModel

Namespace AxMSComctlLib

    Public Class AxStatusBar
        Inherits StatusBar
        Implements ISupportInitialize

        ' The saved ActiveX state is accepted and not used.
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace AxRichTextLib

    Public Class AxRichTextBox
        Inherits RichTextBox
        Implements ISupportInitialize

        ' The saved ActiveX state is accepted and not used.
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
