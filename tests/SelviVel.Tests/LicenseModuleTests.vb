Imports SelviVel
Imports Xunit

' LicenseModule keeps one licence state per process; the tests of this class run one after another.
Public Class LicenseModuleTests
    ''' <summary>
    ''' The single saved key used by every test; it is expected to be refused and to decode to no
    ''' licence.
    ''' </summary>
    Private Const Key As String = "7Q2M-K4XD-93HT"
    ''' <summary>
    ''' LM_Updated events counted since Start last reset it.
    ''' </summary>
    Private updates As Integer

    Private Sub Counted(ByVal sender As Object, ByVal e As EventArgs)
        updates += 1
    End Sub

    ' Starts the licence state from one device and one saved key, then counts LM_Updated from here on.
    Private Sub Start()
        ' Each test calls this first, so it starts from the same call into the shared state
        ' whatever ran before.
        LicenseModule.LM_Init(New List(Of String) From {"100234"}, New List(Of String) From {Key})
        updates = 0
    End Sub

    ''' <summary>
    ''' Eleven gate flags, the same count as LM_AppliedOptions.
    ''' </summary>
    Private Shared Function Gates() As Boolean()
        Return {LicenseModule.LM_Unlocked_Base, LicenseModule.LM_Unlocked_DCIEM, LicenseModule.LM_Unlocked_USN,
                LicenseModule.LM_Unlocked_TelriNex, LicenseModule.LM_Unlocked_MT92, LicenseModule.LM_Unlocked_Norwegian,
                LicenseModule.LM_Unlocked_GPS, LicenseModule.LM_Unlocked_Analox, LicenseModule.LM_Unlocked_SatSystems,
                LicenseModule.LM_Unlocked_Cygnus, LicenseModule.LM_Unlocked_CustomReport1}
    End Function

    Private Shared Sub AssertAllLocked()
        Assert.Empty(LicenseModule.LM_StoredLicenses)
        Assert.Equal(11, LicenseModule.LM_AppliedOptions.Count)
        Assert.All(LicenseModule.LM_AppliedOptions, Sub(o) Assert.False(o.Unlocked OrElse o.OptionActive))
        Assert.DoesNotContain(True, Gates())
    End Sub

    ''' <summary>
    ''' The handler is attached only while the job runs. It is removed in Finally, so a failing
    ''' assertion inside does not leave it on the shared event for later tests.
    ''' </summary>
    Private Sub Watch(ByVal job As Action)
        AddHandler LicenseModule.LM_Updated, AddressOf Counted
        Try
            job()
        Finally
            RemoveHandler LicenseModule.LM_Updated, AddressOf Counted
        End Try
    End Sub

    <Fact>
    Public Sub InitGivesElevenDistinctLockedOptionsAndSignals()
        Start()
        ' Calling LM_Init a second time still raises LM_Updated.
        Watch(Sub() LicenseModule.LM_Init(New List(Of String) From {"100234"}, New List(Of String) From {Key}))
        Assert.True(updates > 0)
        ' Each of the eleven options has its own name.
        Assert.Equal(11, LicenseModule.LM_AppliedOptions.Select(Function(o) o.Name).Distinct().Count())
        AssertAllLocked()
    End Sub

    <Fact>
    Public Sub AddedKeysAreRefused()
        Start()
        Watch(Sub()
                  LicenseModule.LM_AddLicense(Key)
                  LicenseModule.LM_AddLicense("")
              End Sub)
        ' Neither the saved key nor an empty string raises LM_Updated.
        Assert.Equal(0, updates)
        AssertAllLocked()
    End Sub

    <Fact>
    Public Sub KeyDecodesToNoLicence()
        Start()
        Assert.Null(LicenseModule.LM_GetLicenseFromSerialKey(Key))
        ' A key of only spaces also gives Nothing.
        Assert.Null(LicenseModule.LM_GetLicenseFromSerialKey("   "))
    End Sub

    <Fact>
    Public Sub DeletingAnUnknownKeyChangesNothing()
        Start()
        Watch(Sub() LicenseModule.LM_DeleteLicense(Key))
        Assert.Equal(0, updates)
        AssertAllLocked()
    End Sub

    <Fact>
    Public Sub ReloadedPartnerDevicesUnlockNothing()
        Start()
        ' Reloading the partner devices raises LM_Updated even though nothing is unlocked.
        Watch(Sub() LicenseModule.LM_ReLoadPartnerDevices(New List(Of String) From {"100234", "0"}))
        Assert.True(updates > 0)
        AssertAllLocked()
    End Sub
End Class
