' Resize is a job of this part alone.
Partial Public Class JobTests
    <Fact>
    Public Sub ResizeKeepsTheTreeFillingTheWindowAndTheNameRowInView()
        form.ClientSize = New Drawing.Size(400, 300)
        Assert.Equal(394, form.tvFiles.Width)
        Assert.Equal(264, form.tvFiles.Height)
        Assert.Equal(form.tvFiles.Bottom + 3, form.txtName.Top)
        Assert.InRange(form.txtName.Bottom, 0, 300)
    End Sub
End Class
