Imports System.Windows.Forms
Imports Xunit

Public Class Form1Tests

    Friend Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        ' Searches nested containers too and takes the first match. A name that is not found
        ' raises IndexOutOfRangeException.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub AdvancedWidensTheFormAndRevealsTheHiddenOptions()
        Using f As New DBSETUP.Form1()
            ' The form is shown because a control's Visible reads False while its form is hidden.
            f.Show()
            Dim narrow = f.Width
            Find(Of Button)(f, "Button3").PerformClick()
            Assert.True(f.Width > narrow)
            Assert.True(Find(Of RadioButton)(f, "RadioButton2").Visible)
            Assert.True(Find(Of TextBox)(f, "TextBox3").TabStop)
            Find(Of Button)(f, "Button3").PerformClick()
            Assert.Equal(narrow, f.Width)
            Assert.False(Find(Of RadioButton)(f, "RadioButton2").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWizard()
        Dim f As New DBSETUP.Form1()
        f.Show()
        Find(Of Button)(f, "Button1").PerformClick()
        ' Closing a modeless form that has been shown disposes it.
        Assert.True(f.IsDisposed)
    End Sub

End Class
