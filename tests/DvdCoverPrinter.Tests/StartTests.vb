''' <summary>
''' Checks the main form as it first opens: the title carries the assembly's major, minor and build
''' version, and the cover type list starts on the first of seven entries.
''' </summary>
Public Class StartTests

    <Fact>
    Sub MainFormOpensWithTitleAndDvdLayout()
        Using main = StartMain()
            Dim version = GetType(Form1).Assembly.GetName().Version
            Assert.Equal($"Cover Designer - v{version.Major}.{version.Minor}.{version.Build}", main.lblFormTitle.Text)
            Assert.Equal(7, main.cmbCoverType.Items.Count)
            Assert.Equal(0, main.cmbCoverType.SelectedIndex)
            Assert.Equal("DVD (Standard - 14mm back)", main.cmbCoverType.Text)
        End Using
    End Sub
End Class
