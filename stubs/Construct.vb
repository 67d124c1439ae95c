' Stand-in for the NorthernApex construct settings that the station reads.
Namespace NorthernApex.CabineTRACK.CWS.Comm.Construct

    Public NotInheritable Class Strings
        Public NotInheritable Class ConfigurationSetting
            ''' <summary>The EC number a tag carries before it is first encoded.</summary>
            Public Const BlankTagValue As String = "00"
        End Class
    End Class

End Namespace
