Imports Cylaza.Sysatro.CAS.Core
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain

    Public Class InsuranceBLL

        ''' <summary>The receipt with its customer and patient, one row per refund made against it
        ''' (one row with empty refund columns where there is none).</summary>
        Public Function PrintCashReceipt(ByVal rpcslno As String, ByVal mhCode As String) As DataTable
            ' CInt(rpcslno) throws on non-numeric text before any query runs. Filtering on both
            ' serial and mh_code gives no rows for another hospital's receipt. The customer join
            ' is inner, while patient and refund columns are DBNull when missing. Dates are
            ' formatted DD/MM/YYYY in SQL, except rfd_date, which stays a date. ptage counts whole
            ' years from birth to receipt date: born 15/06/1990, receipt 01/11/2026 gives "36".
            ' Refund rows follow rf_slno.
            Return GetDataTable(
                "SELECT r.rc_no, to_char(r.rcd_date, 'DD/MM/YYYY') AS rcd_date," &
                " r.rcn_cash, r.rcn_chk, r.rcn_card, r.rcn_dd, r.rcn_neft, r.rcn_tds," &
                " r.rcc_chqddno, to_char(r.rcd_chqdddate, 'DD/MM/YYYY') AS rcd_chqdddate, r.rcc_accno, r.rcc_bank," &
                " r.rcc_hosbank AS hosbank, r.rcc_neftrefno, to_char(r.rcd_neftdate, 'DD/MM/YYYY') AS rcd_neftdate, r.rcc_neftbank," &
                " c.cuc_name, r.pt_no AS rcc_ptno, r.pt_no, p.ptc_ptname AS ptfullname," &
                " date_part('year', age(r.rcd_date, p.ptd_dob))::integer::text AS ptage, p.ptc_sex," &
                " p.ptc_loadd1, p.ptc_loadd2, p.ptc_loadd3, p.ptc_loadd4, p.ptc_mobile," &
                " r.usc_name, r.cnc_desc, r.rcf_remarks, r.rcc_patientadvance AS patientadvance," &
                " f.rfd_date, f.rfn_cash, f.rfn_chk, f.rfn_card, f.rfn_dd, f.rfc_chqddno," &
                " f.rfc_hosbank AS refhosbank, f.usc_name AS refunduser" &
                " FROM receipt r JOIN customer c ON c.cu_code = r.cu_code" &
                " LEFT JOIN patient p ON p.pt_no = r.pt_no" &
                " LEFT JOIN refund f ON f.rpc_slno = r.rpc_slno" &
                " WHERE r.rpc_slno = @rpcslno AND r.mh_code = @mhcode ORDER BY f.rf_slno",
                New NpgsqlParameter("rpcslno", CInt(rpcslno)), New NpgsqlParameter("mhcode", mhCode))
        End Function

        ''' <summary>The bills that the receipt settles.</summary>
        Public Function GetReceiptDetails(ByVal rpcslno As String, ByVal mhCode As String) As DataTable
            ' Joining receipt makes mh_code restrict the bills too. Each row carries one bill's
            ' amount, discount and TDS, ordered by bill date and then bill number. billdate stays
            ' a date value, unlike the receipt query's text dates.
            Return GetDataTable(
                "SELECT b.billno, b.billdesc, b.billdate, b.pt_no, p.ptc_ptname," &
                " b.rcn_amount, b.rdn_discount, b.rsn_tds" &
                " FROM receipt_bill b JOIN receipt r ON r.rpc_slno = b.rpc_slno" &
                " LEFT JOIN patient p ON p.pt_no = b.pt_no" &
                " WHERE r.rpc_slno = @rpcslno AND r.mh_code = @mhcode ORDER BY b.billdate, b.billno",
                New NpgsqlParameter("rpcslno", CInt(rpcslno)), New NpgsqlParameter("mhcode", mhCode))
        End Function

    End Class

End Namespace
