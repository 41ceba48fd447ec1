' Stand-in for the outside licence module LC.vvv. Its check always refuses: no key passes.
Imports CommonData

Namespace License
    Public Class ClLicC
        Public Property PushID As Integer
        Public Property PopID As Integer
        ''' <summary>The event source that SetLog writes under.</summary>
        Public Property Name As String = ""

        Public Function ckLic(key As String, isLogCheck As Boolean) As ClLicCData.CkLicInfo
            Return New ClLicCData.CkLicInfo()
        End Function

        Public Sub SetLog(mode As ClLicCData.logMode, key As String)
            EventLog.WriteEntry(Name, mode.ToString(), EventLogEntryType.Information)
        End Sub
    End Class
End Namespace
