Imports System.Data.Common
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Each method opens its own connection through DataAccess and closes it when the call ends.
    ''' </summary>
    Public Class LabResultBLL
        ''The lab outlet's settings; each one that is not set is N
        Public Function GetLabParameter(ByVal hoCode As String, ByVal lbCode As String) As LABParameterSettingDTO
            ' The DTO's own defaults cover the case where no labparameter row matches. NVL in the
            ' query covers a row that exists but has null columns. Either way, an unset value
            ' reads as N.
            Dim objParam As New LABParameterSettingDTO()
            ' When several rows share mh_code and lb_code, only the first row returned is read.
            ' The query has no ORDER BY to decide which one that is.
            Dim objData As DataTable = GetDataTable("SELECT NVL(lpc_showcancelreason, 'N') AS showcancelreason, NVL(lpc_enablesrvcenosearch, 'N') AS enablesrvcenosearch, NVL(lpc_screquired, 'N') AS screquired " &
                                                    "FROM labparameter WHERE mh_code = :p0 AND lb_code = :p1", hoCode, lbCode)
            If objData.Rows.Count > 0 Then
                objParam.ShowCancelReason = objData.Rows(0)("showcancelreason")
                objParam.EnableSrvceNosearch = objData.Rows(0)("enablesrvcenosearch")
                objParam.SCRequired = objData.Rows(0)("screquired")
            End If
            Return objParam
        End Function

        ''The hospital's lab outlet, "" where it has none
        Public Function GetLabOutLet(ByVal hoCode As String) As String
            ' Ordering by lb_code makes a hospital with several outlets answer its lowest code.
            ' For example, outlets L02 and L01 give L01.
            Dim objData As DataTable = GetDataTable("SELECT lb_code FROM laboutlet WHERE mh_code = :p0 ORDER BY lb_code", hoCode)
            If objData.Rows.Count > 0 Then Return objData.Rows(0)("lb_code")
            Return ""
        End Function

        ''The billed tests not yet cancelled that meet the caller's condition (AND ...)
        Public Function GetSampleCancellationData(ByVal condition As String) As DataTable
            ' The condition is appended right after the cancel filter, so it must begin with AND
            ' and may use the aliases below. An empty condition lists every uncancelled test. The
            ' LEFT JOINs keep tests that lack a salutation or product row, with nulls in those
            ' columns. The inner join drops any bill with no patient row.
            Return GetDataTable("SELECT billmast.bmc_slno, testresult.bmc_cnt, testresult.pd_code, testresult.tsc_pdcodesub, testresult.smc_slno, " &
                                "billmast.pt_no, billmast.bm_no, billmast.bmd_date, prodmast.pdc_desc, salutation.sac_alias, patient.ptc_name, " &
                                "NVL(testresult.tsc_testoutside, 'N') AS tsc_testoutside, NVL(testresult.tsc_smpaccepted, 'N') AS tsc_smpaccepted " &
                                "FROM billmast JOIN testresult ON testresult.bmc_slno = billmast.bmc_slno " &
                                "JOIN patient ON patient.pt_no = billmast.pt_no " &
                                "LEFT JOIN salutation ON salutation.sa_code = patient.sa_code " &
                                "LEFT JOIN prodmast ON prodmast.pd_code = testresult.pd_code " &
                                "WHERE NVL(testresult.tsc_cancel, 'N') <> 'Y' " & condition &
                                " ORDER BY billmast.bmd_date, billmast.bm_no, testresult.bmc_cnt")
        End Function

        ''' <summary>
        ''' Supplies the codes and descriptions for the cancel-reason list, sorted by description.
        ''' </summary>
        Public Function GetLabCancelReasonMaster() As DataTable
            Return GetDataTable("SELECT rs_code, rsc_desc FROM cancelreason ORDER BY rsc_desc")
        End Function

        ''Records each test as cancelled with its reason, the user and the time, all or none
        Public Function UpdateSampleCancellation(ByVal cancelData As List(Of LabResultVerifyDTO)) As Boolean
            Using connection As DbConnection = OpenConnection()
                ' One transaction covers every row's update, so a failure on any row also undoes
                ' the rows updated before it.
                Dim transaction As DbTransaction = connection.BeginTransaction()
                Try
                    For Each cancel As LabResultVerifyDTO In cancelData
                        ' The placeholders follow the argument order: the reason is :p0, the user
                        ' :p1 and the time :p2. The four key columns, :p3 to :p6, pick out one
                        ' test row.
                        Dim command As DbCommand = CreateCommand(connection,
                            "UPDATE testresult SET tsc_cancel = 'Y', tsc_cancelreason = :p0, tsc_canceluser = :p1, tsd_canceldate = :p2 " &
                            "WHERE bmc_slno = :p3 AND bmc_cnt = :p4 AND pd_code = :p5 AND tsc_pdcodesub = :p6",
                            cancel.CancelReason, cancel.UserCode, Date.Now, cancel.BmcSlno, cancel.BmcCnt, cancel.PdCode, cancel.PdCodeSub)
                        ' Each command is enlisted in the transaction so that its update commits
                        ' or rolls back together with the others.
                        command.Transaction = transaction
                        command.ExecuteNonQuery()
                    Next
                    ' An empty list commits no change and still returns True.
                    transaction.Commit()
                    Return True
                Catch ex As Exception
                    ' The rollback comes before logging, so the batch is undone even if writing
                    ' the log throws. The database's message reaches ErrorLog.txt through ex.
                    transaction.Rollback()
                    Call New GenFunction().AddToLogFile("Method : UpdateSampleCancellation , Exception: " & ex.Message, ex, "", "")
                    ' False means no row of the batch was cancelled.
                    Return False
                End Try
            End Using
        End Function
    End Class
End Namespace
