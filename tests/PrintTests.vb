Imports System.IO
Imports System.Reflection
Imports NUnit.Framework

<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class PrintTests

    Private Shared frm As FrmMain

    <OneTimeSetUp>
    Public Sub StartProgram()
        frm = New FrmMain()
        Dim handle As IntPtr = frm.Handle
        GetType(FrmMain).GetMethod("FrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            frm.Dispose()
        End If
    End Sub

    <Test>
    Public Sub Diag()
        Dim seen As String = ""
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick,
            Sub()
                For Each openForm As Form In Application.OpenForms
                    seen &= openForm.GetType.Name & "(" & openForm.Visible & ") "
                    If TypeOf openForm Is FrmPrint AndAlso openForm.Visible Then
                        timer.Stop()
                        seen &= " size " & openForm.Size.ToString
                        Dim bmp As New Bitmap(openForm.Width, openForm.Height)
                        openForm.DrawToBitmap(bmp, New Rectangle(0, 0, openForm.Width, openForm.Height))
                        bmp.Save("/tmp/prt/frmprint.png")
                        openForm.Close()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Dim t0 = DateTime.Now
        frm.MnuPrint.PerformClick()
        timer.Dispose()
        TestContext.Progress.WriteLine("took " & (DateTime.Now - t0).TotalSeconds & " seen " & seen)
    End Sub
End Class
