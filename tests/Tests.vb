Imports Microsoft.Win32
Imports Xunit

' Registry tests write only to the temporary folder that MONO_REGISTRY_PATH names. None of them
' writes the "L" value or a "T" date that puts the trial in force.
Public Class RegistryTests
    Implements IDisposable
    Const CKey = "cmdXCF.13"
    Const RefundKey = "XECF-1-5-21-3790850702"
    Private ReadOnly Helper As New EC64.SystemHelper

    ''' <summary>
    ''' Dispose runs before each test too, so every test starts with both keys absent even after an
    ''' earlier run that was cut short.
    ''' </summary>
    Public Sub New()
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing False lets the delete pass over a key that does not exist instead of throwing.
        Registry.ClassesRoot.DeleteSubKeyTree(CKey, False)
        Registry.ClassesRoot.DeleteSubKeyTree(RefundKey, False)
    End Sub

    Private Sub Write(name As String, value As String)
        Using key = Registry.ClassesRoot.CreateSubKey(CKey)
            key.SetValue(name, value)
        End Using
    End Sub

    <Theory>
    <InlineData(Nothing, Nothing)>
    <InlineData("L", "wrong")>
    <InlineData("Sec", "End")>
    <InlineData("T", "-15")>
    <InlineData("T", "1")>
    Public Sub TrialGateBlocksAnUnlicensedInstall(name As String, value As String)
        ' "T" rows hold day offsets that become dates relative to today: -15 gives fifteen days
        ' ago and 1 gives tomorrow, and neither makes the install licensed.
        If name = "T" Then value = Date.Today.AddDays(CInt(value)).ToString()
        ' The Nothing row writes no value, so it tests an empty key.
        If name IsNot Nothing Then Write(name, value)
        Assert.False(Helper.IslicensedVersion())
        Assert.True(Helper.Enabledx())
    End Sub

    <Fact>
    Public Sub TrialMessageIsSetupWithoutTAndExpiryWithAnOldOne()
        ' Without any "T" value the setup message is returned, and a "T" thirty days old switches
        ' it to the expiry message.
        Assert.StartsWith("It seems your system does not allow", Helper.SetMgWin7WinV())
        Write("T", Date.Today.AddDays(-30).ToString())
        Assert.StartsWith("The 15 day trial period has expired.", Helper.SetMgWin7WinV())
    End Sub

    <Fact>
    Public Sub RefundMarkerFollowsTheRefundKey()
        ' The result is Nothing until the refund key exists, and then it is the fixed marker
        ' string asserted below.
        Assert.Null(Helper.prcCheckedRefundMyMoney_WhatTheHelp())
        Registry.ClassesRoot.CreateSubKey(RefundKey).Close()
        Assert.Equal(" JABS. XCF15213790850702.XCF", Helper.prcCheckedRefundMyMoney_WhatTheHelp())
    End Sub

    <Fact>
    Public Sub ReadValueReadsAPresentKeyAndLeavesValueForAMissingOne()
        Dim value As Object = "before"
        ' A missing value gives False and leaves the ByRef argument as it was, so a value preset
        ' by the caller works as a default.
        Assert.False(EC64.CReg.ReadValue(Registry.ClassesRoot, CKey, "Sec", value))
        Assert.Equal("before", value)
        Write("Sec", "End")
        Assert.True(EC64.CReg.ReadValue(Registry.ClassesRoot, CKey, "Sec", value))
        Assert.Equal("End", value)
    End Sub
End Class

Public Class SystemTests
    Private ReadOnly Helper As New EC64.SystemHelper

    <Fact>
    Public Sub HolaAppendsOne()
        Assert.Equal("Hola1", Helper.Hola("Hola"))
    End Sub

    <Fact>
    Public Sub PrcLinkStartsTheTarget()
        ' The script creates the mark file when it runs, so the mark's presence shows that the
        ' target was started.
        Dim script = IO.Path.GetTempFileName(), mark = script & ".mark"
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch '" & mark & "'" & vbLf)
        ' Without the execute bit the script could not be started directly.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Helper.prcLink(script)
        ' The started process may finish after prcLink returns, so the test waits up to 100 × 100
        ' ms = 10 seconds for the mark.
        For i = 1 To 100
            If IO.File.Exists(mark) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(IO.File.Exists(mark))
    End Sub

    <Fact>
    Public Sub DeletesPassOverAMissingFile()
        Dim first = IO.Path.GetTempFileName(), second = IO.Path.GetTempFileName()
        Helper.ShellDelete(first)
        Helper.SDeletebyPath(second)
        Assert.False(IO.File.Exists(first) Or IO.File.Exists(second))
        ' This deletes a file that is already gone and must not throw.
        Helper.ShellDelete(first)
    End Sub

    <Fact>
    Public Sub MoveBookMovesAndPassesOverAnExistingDestination()
        Dim book = IO.Path.GetTempFileName(), other = IO.Path.GetTempFileName(), moved = book & ".xlsx"
        Helper.MoveBook(book, moved)
        Assert.True(IO.File.Exists(moved) And Not IO.File.Exists(book))
        ' GetTempFileName already created "other", so this move is passed over and "moved" stays
        ' where it is.
        Helper.MoveBook(moved, other)
        Assert.True(IO.File.Exists(moved))
    End Sub

    ' The test command's xvfb-run sets a 1024x768 screen.
    <Fact>
    Public Sub ScreenSizeIsThePrimaryScreens()
        Assert.Equal(1024, Helper.ScreenWidth())
        Assert.Equal(768, Helper.ScreenHeight())
    End Sub

    ' stubs/printers adds Alpha, then Beta as the default.
    <Fact>
    Public Sub PrintersComeFromTheSystem()
        Assert.Equal("Beta", Helper.DefaultPrinterInfo())
        Assert.Equal("Beta,Alpha", Helper.Get_Printers_local())
    End Sub
End Class
