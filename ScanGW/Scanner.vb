' Defines a per-scanner configuration record, and a structure pairing that record with a BDC_data
' payload so both travel as one value.
Imports System.Web.Services.Protocols

''' <summary>
''' Values are set explicitly, so an Access field left unset defaults to 0, which is BatchInput.
''' </summary>
Public Enum EServiceAccess
	WebService = 1
	BatchInput = 0
End Enum

Public Structure Scanner
	Public ScannerId As String
	Public WebService As String
	Public BatchInputConfigPath As String
	Public SapAccessConfigPath As String
	Public Access As EServiceAccess
	Public IpAddress As String
       Public Port As String
End Structure

Public Structure BDC_data_struct
	Public Scanner As Scanner
	Public data As BDC_data
End Structure
