Public Class HostTests
    Inherits Host

    <Fact>
    Sub La_cad2cnc_OpensTheWindowWithItsIcon()
        Open("123456_Blech.dwg", "AcDbLine;AM_0;0;0;10;0")
        Run("la_CAD2CNC")
        Dim menu = Application.OpenForms.OfType(Of SelraVik.Menu)().Single()
        Assert.Equal("CAD2CNC", menu.Text)
        Assert.Equal(16, menu.Icon.Width)
        Assert.Equal("123456_Blech.dwg", menu.Controls("TextBox1").Text)
    End Sub

End Class
