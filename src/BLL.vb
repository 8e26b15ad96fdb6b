Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core
    Public Class PharmacyStoreBLL
        ' The decimals settings of the signed-in hospital.
        Public Function GetInventorySettingsForHospital() As DataTable
            Return GetTable("select hon_decimal, hon_inventorydecimal from hospital where ho_code = @p0", HttpContext.Current.Session("HoCode"))
        End Function

        ' The hospital's approved POs, newest first; a bound or code that is Nothing or empty is no bound.
        Public Function POApprovedList(ByVal fromDate As Object, ByVal toDate As Object, ByVal storeCode As Object, ByVal hoCode As Object, ByVal supplierCode As String) As DataTable
            Dim sSql = "select * from po_view where ho_code = @p0 and poc_status = 'A'"
            If fromDate IsNot Nothing Then sSql &= " and po_day >= @p1"
            If toDate IsNot Nothing Then sSql &= " and po_day <= @p2"
            If Len(storeCode) > 0 Then sSql &= " and st_code = @p3"
            If Len(supplierCode) > 0 Then sSql &= " and su_code = @p4"
            Return GetTable(sSql & " order by po_day desc, poc_slno desc", hoCode, fromDate, toDate, storeCode, supplierCode)
        End Function

        ' One row per line of the PO, each with the PO's own columns.
        Public Function GetPOINDetl(ByVal pocSlno As Integer, ByVal hoCode As String) As DataTable
            Return GetTable("select p.*, d.sl, d.it_code, i.itc_alias, i.itc_desc, d.pdn_qty, i.itc_purtype, d.pdn_free, i.itc_fretype, d.pdn_rate, d.pdn_mrp, d.pdn_disamt, d.pdn_taxamt, t.txc_desc, d.pdn_value " &
                            "from po_view p join po_detail d on d.poc_slno = p.poc_slno join item i on i.it_code = d.it_code left join tax t on t.txc_code = d.txc_code " &
                            "where p.poc_slno = @p0 and p.ho_code = @p1 order by d.sl", pocSlno, hoCode)
        End Function

        ' sFilter is SQL text built by the page; the other two arguments are not used by this page.
        Public Function GetStore(ByVal hoCode As String, ByVal sStoreCode As String, ByVal sFilter As String, ByVal sOrder As String) As DataTable
            Return GetTable("select st_code, psc_desc from store where ho_code = @p0 and " & sFilter & " order by psc_desc", hoCode)
        End Function

        Public Function GetSupplier(ByVal hoCode As String, ByVal sFilter As String) As DataTable
            Return GetTable("select su_code, suc_name from supplier where ho_code = @p0 and " & sFilter & " order by suc_name", hoCode)
        End Function

        ' Takes the listed POs out of the approved state in one transaction, logging each; returns "Success" or the error's message.
        Public Function CancelPOApprDisp(ByVal poList As List(Of POApprove), ByVal sFileName As String, ByVal sUserName As String, ByVal sClientIP As String) As Object
            Using con = NewConnection()
                con.Open()
                Dim tran = con.BeginTransaction()
                Try
                    For Each po In poList
                        NewCommand("update po_head set poc_status = 'C', po_appr_usr = @p1, poc_appremark = @p2 where poc_slno = @p0", con, po.POC_SLNO, po.PO_APPR_USR, po.POC_APPREMARK).ExecuteNonQuery()
                        NewCommand("insert into po_cancel_log (poc_slno, log_time, file_name, user_name, client_ip) values (@p0, now(), @p1, @p2, @p3)", con, po.POC_SLNO, sFileName, sUserName, sClientIP).ExecuteNonQuery()
                    Next
                    tran.Commit()
                    Return "Success"
                Catch ex As Exception
                    tran.Rollback()
                    Return ex.Message
                End Try
            End Using
        End Function
    End Class

    Public Class MenuBLL
        ' The menu rights the user holds in that hospital and module.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal sModule As String, ByVal sType As String, ByVal sMenu As String) As DataTable
            Return GetTable("select cmenu_uniqueid from user_menu where ho_code = @p0 and usc_code = @p1 and module = @p2", hoCode, userCode, sModule)
        End Function
    End Class

    Public Class IndentPreparationBLL
        ' The item's three latest purchase receipt lines, newest first.
        Public Function GetlastThreePurchaseDetails(ByVal itemCode As String) As DataTable
            Return GetTable("select r.doc, r.bill, r.grn_date as day, s.suc_name as suplier, r.itc_batchno, r.rates, r.rates * r.qty as stkvalue, r.qty, i.itc_purtype as purchtype, r.free, i.itc_fretype as freetype " &
                            "from purchase_receipt r join supplier s on s.su_code = r.su_code join item i on i.it_code = r.it_code where r.it_code = @p0 order by r.grn_date desc limit 3", itemCode)
        End Function
    End Class
End Namespace
