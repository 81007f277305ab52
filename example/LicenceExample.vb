' 005: start the licence state from the device serials and saved keys, then print the gates.
Module LicenceExample
    Public Sub Run()
        ' One serial and one key are passed, each as a one-item list; LicenseModule keeps the
        ' resulting state in shared members, so every read below must come after this call.
        SelviVel.LicenseModule.LM_Init(New List(Of String) From {"100234"}, New List(Of String) From {"7Q2M-K4XD-93HT"})
        ' Stored licences and applied options are read back as counts only.
        Console.WriteLine("005 stored licences: " & SelviVel.LicenseModule.LM_StoredLicenses.Count &
                          ", options: " & SelviVel.LicenseModule.LM_AppliedOptions.Count)
        ' Each LM_Unlocked_ gate is concatenated as text, giving one name=value pair per option on
        ' a single line.
        Console.WriteLine("005 gates: Base=" & SelviVel.LicenseModule.LM_Unlocked_Base &
                          " DCIEM=" & SelviVel.LicenseModule.LM_Unlocked_DCIEM &
                          " USN=" & SelviVel.LicenseModule.LM_Unlocked_USN &
                          " TelriNex=" & SelviVel.LicenseModule.LM_Unlocked_TelriNex &
                          " MT92=" & SelviVel.LicenseModule.LM_Unlocked_MT92 &
                          " Norwegian=" & SelviVel.LicenseModule.LM_Unlocked_Norwegian &
                          " GPS=" & SelviVel.LicenseModule.LM_Unlocked_GPS &
                          " Analox=" & SelviVel.LicenseModule.LM_Unlocked_Analox &
                          " SatSystems=" & SelviVel.LicenseModule.LM_Unlocked_SatSystems &
                          " Cygnus=" & SelviVel.LicenseModule.LM_Unlocked_Cygnus &
                          " CustomReport1=" & SelviVel.LicenseModule.LM_Unlocked_CustomReport1)
    End Sub
End Module
