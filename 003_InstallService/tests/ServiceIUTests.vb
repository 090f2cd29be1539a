Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports Xunit

Public Class ServiceIUTests

    ''' <summary>
    ''' This subclass exists only to reach the protected OnKeyDown, so a test can press a key
    ''' without a real keyboard message.
    ''' </summary>
    Private Class KeyedServiceIU
        Inherits ServiceIU

        Public Sub Press(key As Keys)
            OnKeyDown(New KeyEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub ANewServiceIUHoldsItsIconAndBothButtons()
        Using form As New ServiceIU()
            Dim expected As New MemoryStream(), actual As New MemoryStream()
            ' Icon has no value equality, so the icon from the form's own resources and the form's
            ' icon are both saved to streams and compared byte for byte.
            CType(New ComponentResourceManager(GetType(ServiceIU)).GetObject("$this.Icon"), Icon).Save(expected)
            form.Icon.Save(actual)
            Assert.Equal(expected.ToArray(), actual.ToArray())
            Dim texts = form.Controls.OfType(Of Button)().Select(Function(b) b.Text).ToList()
            ' The expected order, Uninstall then Install, follows the order of the form's Controls
            ' collection.
            Assert.Equal({"&Uninstall", "&Install"}, texts)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesTheWindowAndAnotherKeyDoesNot()
        Using form As New KeyedServiceIU()
            ' Showing the form first makes Visible true, so a later False can come only from
            ' Escape.
            form.Show()
            form.Press(Keys.Enter)
            Assert.True(form.Visible)
            form.Press(Keys.Escape)
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AServiceThatTheHostDoesNotKnowIsNotInstalled()
        Using form As New ServiceIU()
            Assert.False(form.InstalledService())
        End Using
    End Sub

End Class
