Imports System.IO

<Collection("ftp")>
Public Class StartTests

    ' Issue 2: the main window loads its resources, both image-list images among them.
    <Fact>
    Public Sub MainWindowLoadsItsImages()
        FtpServer.Reset()
        Ui.Run(Sub(main)
                   Assert.Equal(2, main.imageList1.Images.Count)
                   Assert.NotNull(main.Icon)
                   Assert.NotNull(main.ToolStripButton5.Image)
               End Sub)
    End Sub
End Class
