Imports System.Windows.Forms
Imports NUnit.Framework

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LauncherTests

    ' L1: once shown, the launcher has no control box and carries the balloon tooltips of Form1_Shown.
    <Test>
    Public Sub WindowOpensWithTooltipsAndNoControlBox()
        Using form As New SilentdB20_.Form1()
            form.Show()
            Application.DoEvents()
            Assert.That(form.ControlBox, [Is].False)
            Assert.That(form.ToolTip1.IsBalloon, [Is].True)
            Assert.That(form.ToolTip1.GetToolTip(form.Button8), [Is].EqualTo("Otvorite aplikaciju zajedno s Gstarcad programom"))
            Assert.That(form.ToolTip1.GetToolTip(form.Button11), [Is].EqualTo("Otvorite aplikaciju u otvorenom Progecad programu"))
            Assert.That(form.TextBox1.Text, [Is].Not.Empty)
        End Using
    End Sub

End Class
