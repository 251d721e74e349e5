Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' A procedure request: its header (number, patient, doctor, outlet, user, hospital, module, package)
    ''' and, one per item, the procedure, quantity, date and the grid's saved, edited and removed marks.
    ''' </summary>
    Public Class ProcedureRequestDto
        Public Property ProcedureNo As String
        Public Property PatientNo As String
        Public Property DoctorCode As String
        Public Property LabCode As String
        Public Property OuCode As String
        Public Property UserCode As String
        Public Property MultiHospitalCode As String
        Public Property ModuleCode As String
        Public Property PackageCode As String
        Public Property PicupDate As Date
        Public Property ProcCode As String
        Public Property ProcCodeOld As String
        Public Property Qty As Decimal
        Public Property ReqDate As Date
        Public Property ItemSlno As Integer
        Public Property IsEdited As Boolean
        Public Property IsRemoved As Boolean
        Public Property IsSaved As Boolean
    End Class
End Namespace
