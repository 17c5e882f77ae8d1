' Holds the SQL text run against an Alta database and two helpers that execute part of it. Most
' message queries carry a [#EDBlobDB#] token and an @MT token, and these are replaced as plain
' text before execution. GetAltaEDBlobDB resolves the token to a bracketed database prefix and
' caches it per database ID in TempDBList through Temp objects. GetAltaEDDocsByGTDNumber calls
' GetAltaEDBlobDB first, then expands @MT from FTSLib's message-type codes and turns each returned
' row into an XML document. The SVH queries bind @PD/@LCD as a postdate window that excludes the
' start and includes the end. Both helpers open the passed connection when it is not open and
' leave it open.
Imports System.Data.SqlClient
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Namespace Alta
Partial Public Class AltaSQLConnection

    Protected Friend Class SQLRequest

        Friend Shared Q_TestConnection As String = ""


        ''' <summary>
        ''' The [#edmsgs#] token is not a SQL name, so this text can run only after the token is
        ''' replaced. The query fails while the RecModify column is absent, and that column is what
        ''' Q_CreateLoadMarker adds.
        ''' </summary>
        Friend Shared Q_TestStructutre As String = "SELECT TOP 1 dbo.[#edmsgs#].RecModify from dbo.[#edmsgs#]"


        Friend Shared Q_GetALTADBID As String = "SELECT service_broker_guid as dbid from master.sys.databases where [name] = '@dtbase'"

        ''' <summary>
        ''' GetAltaEDBlobDB reads the "value" column of this single row to build the [#EDBlobDB#]
        ''' prefix.
        ''' </summary>
        Friend Shared Q_GetEDBlobDB As String = "select top 1 value from dbo.paramdata where section = 'EdMsgBlob'"


        ''' <summary>
        ''' Both ALTERs commit together in one transaction. Because the new column is nullable and
        ''' added without WITH VALUES, existing rows keep NULL in RecModify and only later inserts
        ''' get getdate(). This is why the message queries fall back through IsNull.
        ''' </summary>
        Friend Shared Q_CreateLoadMarker As String = "BEGIN TRANSACTION;  " & _
                                                "ALTER TABLE dbo.EDMsgs ADD RecModify datetime NULL; " & _
                                            "ALTER TABLE dbo.EDMsgs ADD CONSTRAINT DF_EDMsgs_RecModify DEFAULT getdate() FOR RecModify; COMMIT;"



        ''' <summary>
        ''' The BossLog join keeps, for GTD documents, only the row whose GUID text is the maximum
        ''' among rows whose date and time equal some document number's earliest entry. That
        ''' timestamp is rebuilt from ДАТА and ВРЕМЯ as a dd.mm.yyyy string under style 104.
        ''' RecModify is returned as style 127 text (yyyy-mm-ddThh:mi:ss.mmm, 23 characters), so
        ''' ORDER BY on that alias sorts the text in time order. The filter falls back to
        ''' PreparationDateTime when InOutDateTime lies in the future.
        ''' </summary>
        Friend Shared Q_GetMsgs As String = "SELECT dbo.BossLog.NICK AS Nick, dbo.BossLog.IP AS IP, dbo.BossLog.HOST AS HOST, " & _
                                            "CONVERT(VARCHAR(24), IsNull(dbo.EDMsgs.RecModify, dbo.EDMsgs.InOutDateTime), 127) AS RecModify, " & _
                                            "dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, dbo.EDMsgs.InOutDateTime AS InOutDateTime, " & _
                                            "dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, dbo.BossLog.НОМЕР, dbo.Docs.REGNUM AS REGNUM, " & _
                                            "dbo.Docs.DOCKEY, [#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip FROM dbo.Docs INNER JOIN dbo.EDMsgs ON dbo.Docs.GID = dbo.EDMsgs.DocGuid " & _
                                            "left outer JOIN dbo.BossLog ON dbo.Docs.DOCKEY = dbo.BossLog.НОМЕР AND dbo.Docs.DOCTYP = dbo.BossLog.ДОКУМЕНТ AND" & _
                                            "(dbo.BossLog.ДОКУМЕНТ = 'GTD') AND convert(char(50),dbo.BossLog.GUID) IN" & _
                                            "(SELECT max(convert(char(50),GUID)) FROM dbo.BossLog AS BossLog_1 " & _
                                            "WHERE CONVERT(datetime, CONVERT(char(10), ДАТА, 104) + ' ' + ВРЕМЯ, 104) IN " & _
                                            "(SELECT MIN(CONVERT(datetime, CONVERT(char(10), ДАТА, 104) + ' ' + ВРЕМЯ, 104)) " & _
                                            "FROM dbo.BossLog AS bl WHERE (ДОКУМЕНТ = 'GTD') GROUP BY bl.Номер)) " & _
                                            "INNER JOIN [#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                            " WHERE (dbo.EDMsgs.MessageType IN @MT) AND ((IsNull(dbo.EDMsgs.RecModify,CASE WHEN dbo.EDMsgs.InOutDateTime > getdate() THEN dbo.EDMsgs.PreparationDateTime ELSE dbo.EDMsgs.InOutDateTime END) > @IODT))" & _
                                            " ORDER BY RecModify"


        Friend Shared Q_GetMsgsSmpl As String = "SELECT '' AS Nick, '' AS IP, '' AS HOST, " & _
                                                "CONVERT(VARCHAR(24), IsNull(dbo.EDMsgs.RecModify,CASE WHEN dbo.EDMsgs.InOutDateTime > getdate() THEN dbo.EDMsgs.PreparationDateTime ELSE dbo.EDMsgs.InOutDateTime END), 127) AS RecModify, " & _
                                                "dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, dbo.EDMsgs.InOutDateTime AS InOutDateTime, " & _
                                                "dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, '' as НОМЕР, dbo.Docs.REGNUM AS REGNUM, " & _
                                                "dbo.Docs.DOCKEY, [#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip FROM dbo.Docs INNER JOIN dbo.EDMsgs ON dbo.Docs.GID = dbo.EDMsgs.DocGuid  " & _
                                                "INNER JOIN [#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                                " WHERE (dbo.EDMsgs.MessageType IN @MT) AND ((IsNull(dbo.EDMsgs.RecModify,CASE WHEN dbo.EDMsgs.InOutDateTime > getdate() THEN dbo.EDMsgs.PreparationDateTime ELSE dbo.EDMsgs.InOutDateTime END) > @IODT))" & _
                                                " ORDER BY RecModify"


        ''' <summary>
        ''' This fetches the earliest GTD BossLog entry for one document key separately, giving the
        ''' Nick, IP and host values that the simple queries leave empty.
        ''' </summary>
        Friend Shared Q_GetMsgsSmplBosslog As String = "select top 1 Nick, IP, host " &
                                                        " from dbo.BossLog where dbo.BossLog.НОМЕР = @dockey  AND dbo.BossLog.ДОКУМЕНТ = 'GTD' order by CONVERT(datetime, CONVERT(char(10), ДАТА, 104) + ' ' + ВРЕМЯ, 104)"

        Friend Shared Q_GetMsgsSmplByDocid As String = "SELECT '' AS Nick, '' AS IP, '' AS HOST, " & _
                                                "CONVERT(VARCHAR(24), IsNull(dbo.EDMsgs.RecModify, dbo.EDMsgs.InOutDateTime), 127) AS RecModify, " & _
                                                "dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, dbo.EDMsgs.InOutDateTime AS InOutDateTime, " & _
                                                "dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, '' as НОМЕР, dbo.Docs.REGNUM AS REGNUM, " & _
                                                "dbo.Docs.DOCKEY, [#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip FROM dbo.Docs INNER JOIN dbo.EDMsgs ON dbo.Docs.GID = dbo.EDMsgs.DocGuid  " & _
                                                "INNER JOIN [#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                                " WHERE (dbo.EDMsgs.MessageType IN @MT) AND  " & _
                                                "(dbo.EDMsgs.DocGuid = @docguid)" & _
                                                " ORDER BY RecModify"


        ''' <summary>
        ''' Unlike the other message queries, this one orders by the raw InOutDateTime rather than
        ''' the RecModify text.
        ''' </summary>
        Friend Shared Q_GetMsgsByDocid As String = "SELECT dbo.BossLog.NICK AS Nick, dbo.BossLog.IP AS IP, dbo.BossLog.HOST AS HOST, " & _
                                            "CONVERT(VARCHAR(24), IsNull(dbo.EDMsgs.RecModify, dbo.EDMsgs.InOutDateTime), 127) AS RecModify, " & _
                                            "dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, dbo.EDMsgs.InOutDateTime AS InOutDateTime, " & _
                                            "dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, dbo.BossLog.НОМЕР, dbo.Docs.REGNUM AS REGNUM, " & _
                                            "dbo.Docs.DOCKEY, [#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip FROM dbo.Docs INNER JOIN dbo.EDMsgs ON dbo.Docs.GID = dbo.EDMsgs.DocGuid " & _
                                            "left outer JOIN dbo.BossLog ON dbo.Docs.DOCKEY = dbo.BossLog.НОМЕР AND dbo.Docs.DOCTYP = dbo.BossLog.ДОКУМЕНТ AND" & _
                                            "(dbo.BossLog.ДОКУМЕНТ = 'GTD') AND convert(char(50),dbo.BossLog.GUID) IN" & _
                                            "(SELECT max(convert(char(50),GUID)) FROM dbo.BossLog AS BossLog_1 " & _
                                            "WHERE CONVERT(datetime, CONVERT(char(10), ДАТА, 104) + ' ' + ВРЕМЯ, 104) IN " & _
                                            "(SELECT MIN(CONVERT(datetime, CONVERT(char(10), ДАТА, 104) + ' ' + ВРЕМЯ, 104)) " & _
                                            "FROM dbo.BossLog AS bl WHERE (ДОКУМЕНТ = 'GTD') GROUP BY bl.Номер)) " & _
                                            "INNER JOIN [#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                            " WHERE (dbo.EDMsgs.MessageType IN @MT) AND " & _
                                                "(dbo.EDMsgs.DocGuid = @docguid)" & _
                                                " ORDER BY dbo.EDMsgs.InOutDateTime"


        Friend Shared Q_GetMsgsByGTDNUMSimple As String = "SELECT dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, " & _
                                        "dbo.EDMsgs.InOutDateTime AS InOutDateTime, dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, " & _
                                        "[#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip, " & _
                                        " dbo.Docs.REGNUM AS REGNUM, dbo.Docs.DOCKEY " & _
                                        "FROM dbo.Docs INNER JOIN " & _
                                        "dbo.EDMsgs ON dbo.Docs.GID = dbo.EDMsgs.DocGuid INNER JOIN " & _
                                        "[#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                        " WHERE(dbo.EDMsgs.MessageType IN @MT) AND (dbo.Docs.RegNum = @RegNum)"

        Friend Shared Q_GetMsgsByDocidSimple As String = "SELECT dbo.EDMsgs.NameDS AS NameDS, dbo.EDMsgs.PreparationDateTime AS PreparationDateTime, " & _
                                        "dbo.EDMsgs.InOutDateTime AS InOutDateTime, dbo.EDMsgs.MessageType AS MessageType, dbo.EDMsgs.Result AS RESULT, dbo.EDMsgs.DocGuid AS DocGuid, " & _
                                        "[#EDBlobDB#]dbo.EDMsgsXML.Msg AS msg, [#EDBlobDB#]dbo.EDMsgsXML.zip AS zip " & _
                                        "FROM dbo.EDMsgs INNER JOIN " & _
                                        "[#EDBlobDB#]dbo.EDMsgsxml ON [#EDBlobDB#]dbo.EDMsgsXML.EnvelopeID = dbo.EDMsgs.EnvelopeID" & _
                                        " WHERE(dbo.EDMsgs.DocGuid = @docguid)"
        Friend Shared Q_GetClientInfo As String = "SELECT Organization_OrganizationName as orgName" & ChrW(160) & " FROM [dbo].[CustomsBrokerCertificateList]"


        ''' <summary>
        ''' It returns raw EDMsgs rows under the same type and date filter as Q_GetMsgs, without the
        ''' blob table, so [#EDBlobDB#] needs no replacement.
        ''' </summary>
        Friend Shared Q_GetEdMsgs As String = "select * from dbo.EDMsgs" &
                                              " WHERE (dbo.EDMsgs.MessageType IN @MT) AND ((IsNull(dbo.EDMsgs.RecModify,CASE WHEN dbo.EDMsgs.InOutDateTime > getdate() THEN dbo.EDMsgs.PreparationDateTime ELSE dbo.EDMsgs.InOutDateTime END) > @IODT))"

#Region "СВХ Попытка №3 для АЛТЫ выгрузка сертификата, пассажиров, грузополучателей, въезд и выезд, фрахт-реестр ДТ"
        ''' <summary>
        ''' The first branch pairs each pass with its own contact (npp 0), and the second pairs it
        ''' with each PROP_ENT1_SUB contact (npp 1). A pass with N sub rows therefore yields 1+N
        ''' rows. The final ORDER BY sorts the whole union by postdate.
        ''' </summary>
        Friend Shared Q_AltaSVHGetEnteringInfo As String = String.Concat(
         "SELECT dbo.PROP_ENT.id, 0 as npp,dbo.PROP_ENT.nid, dbo.PROP_ENT.dateen, dbo.PROP_ENT.timeen, dbo.PROP_ENT.ncar, dbo.PROP_ENT.ntir, dbo.PROP_ENT.new1, ",
         "dbo.CONTACT.name, dbo.CONTACT.inn, dbo.CONTACT.email, dbo.CONTACT.ndog, dbo.PROP_ENT.posted, ",
         " dbo.PROP_ENT.postdate FROM dbo.PROP_ENT INNER JOIN ",
         "dbo.CONTACT ON dbo.PROP_ENT.contact = dbo.CONTACT.contact",
         " WHERE (dbo.PROP_ENT.postdate > @PD and dbo.PROP_ENT.postdate <= @LCD) AND (dbo.PROP_ENT.aim = 'доставка груза')" &
         " union all " &
         "SELECT dbo.PROP_ENT.id, 1 as npp, dbo.PROP_ENT.nid, dbo.PROP_ENT.dateen, dbo.PROP_ENT.timeen, dbo.PROP_ENT.ncar, dbo.PROP_ENT.ntir, dbo.PROP_ENT.new1, dbo.CONTACT.name, dbo.CONTACT.inn, ",
         "dbo.CONTACT.email, dbo.CONTACT.ndog, dbo.PROP_ENT.posted, dbo.PROP_ENT.postdate FROM dbo.PROP_ENT INNER JOIN ",
         "dbo.PROP_ENT1_SUB ON dbo.PROP_ENT.id = dbo.PROP_ENT1_SUB.main_id INNER JOIN ",
         "dbo.CONTACT ON dbo.PROP_ENT1_SUB.trec = dbo.CONTACT.contact",
         " WHERE (dbo.PROP_ENT.postdate > @PD and dbo.PROP_ENT.postdate <= @LCD) AND  (dbo.PROP_ENT.aim = 'доставка груза') ORDER BY dbo.PROP_ENT.postdate"
         )


        ''' <summary>
        ''' This returns the sub rows of one pass that carry a sub_id, each with its contact's
        ''' columns.
        ''' </summary>
        Friend Shared Q_AltaSVHGetPreConsigmentByPassID As String = String.Concat(
       "SELECT * FROM dbo.PROP_ENT1_SUB ",
       " INNER JOIN dbo.CONTACT ON dbo.PROP_ENT1_SUB.trec = dbo.CONTACT.contact ",
       " WHERE(dbo.PROP_ENT1_SUB.sub_id IS NOT NULL) AND dbo.PROP_ENT1_SUB.main_id = @PID"
       ).ToLower


        ''' <summary>
        ''' Because of the inner joins, a registration counts only if it has a sub row whose
        ''' receiver matches a contact. DISTINCT returns each pass number once.
        ''' </summary>
        Friend Shared Q_AltaSVHGetDispetcherInfo As String = String.Concat(
        "SELECT DISTINCT dbo.REG_MAIN.propusk ",
        "FROM dbo.REG_MAIN INNER JOIN ",
        "dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id INNER JOIN ",
        "dbo.CONTACT ON dbo.REG_SUB.receiver = dbo.CONTACT.contact ",
        "WHERE (dbo.REG_MAIN.postdate > @PD  and dbo.REG_MAIN.postdate <= @LCD)"
        ).ToLower

        Friend Shared Q_AltaSVHGetStorageInfo As String = String.Concat(
           "SELECT [date_v],[timedo1],[ndo1],[ids],[area_id],[place],[into_svh],[date_wh],[time_wh],[postdate] FROM [dbo].[REG_AKT1] ",
            "where postdate > @PD and postdate <= @LCD"
        ).ToLower



        ''' <summary>
        ''' The window here applies to ED2Msgs.RecModify rather than postdate, and only messages
        ''' with a treg_num are returned.
        ''' </summary>
        Friend Shared Q_AltaSVHGetDOCustomsReg As String = String.Concat(
            "SELECT [ids], dbo.ED2Msgs.treg_num, dbo.REG_AKT1.ndo1, dbo.REG_AKT1.ntir, dbo.ED2Msgs.RecModify,",
            "dbo.ED2Msgs.msg,dbo.ED2Msgs.zip FROM dbo.REG_AKT1 INNER JOIN ",
            "dbo.ED2Msgs ON dbo.REG_AKT1.guid = dbo.ED2Msgs.DocGuid WHERE(dbo.ED2Msgs.treg_num IS NOT NULL)",
            " AND (dbo.ED2Msgs.RecModify >  @PD and dbo.ED2Msgs.RecModify <= @LCD )"
        ).ToLower

        Friend Shared Q_AltaSVHGetExitInfo As String = String.Concat(
            "SELECT [dateex],[timeex],[id_ent],[postdate] FROM [dbo].[PROP_EXT] ",
            "where postdate > @PD and postdate <= @LCD"
        ).ToLower


        Friend Shared Q_AltaSVHGetFreightClaimInfo As String = String.Concat(
          "SELECT [id], [kakt],[key_id], [ddate],[atime],[ndo1], [postdate] FROM [dbo].[REG_KOMAKT] ",
            "where postdate > @PD and postdate <= @LCD"
        ).ToLower


        ''' <summary>
        ''' Each key_id is returned once for the postdate window, no matter how many REG_OST1 rows
        ''' share it.
        ''' </summary>
        Friend Shared Q_AltaSVHGetStorageExitInfo As String = String.Concat(
            "SELECT DISTINCT dbo.REG_OST1.key_id ",
            "FROM dbo.REG_OST1 where postdate > @PD and postdate <= @LCD"
        ).ToLower

#End Region

#Region "СВХ Попытка №4 для АЛТЫ"
        Friend Shared Q_AltaSVHGetEnteringInfoByPassID As String = String.Concat(
          "SELECT TOP 1 dbo.PROP_ENT.id, dbo.PROP_ENT.nid, dbo.PROP_ENT.dateen, dbo.PROP_ENT.timeen, dbo.PROP_ENT.ncar, ",
          "dbo.PROP_ENT.ntir, dbo.PROP_ENT.new1, dbo.PROP_ENT.posted, dbo.PROP_ENT.postdate FROM dbo.PROP_ENT ",
          "WHERE (dbo.PROP_ENT.id = @PID)"
       ).ToLower

        Friend Shared Q_AltaSVHGetEnteringInfoByConsignmentID As String = String.Concat(
        "SELECT TOP 1 * FROM dbo.REG_MAIN INNER JOIN dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id ",
        "INNER JOIN dbo.CONTACT ON dbo.REG_SUB.receiver = dbo.CONTACT.contact ",
        "WHERE (dbo.reg_sub.ids =@cid)"
        ).ToLower


        ''' <summary>
        ''' tir takes the sub row's cmr and falls back to the registration's tcmr when cmr is NULL.
        ''' </summary>
        Friend Shared Q_AltaSVHGetDispetcherInfoByPassID As String = String.Concat(
        "SELECT dbo.REG_MAIN.propusk, dbo.REG_MAIN.tcmr_tp, isnull(dbo.REG_SUB.cmr,dbo.REG_MAIN.tcmr) as tir, dbo.REG_MAIN.tcmr,dbo.REG_SUB.sub_date, ",
        "dbo.REG_MAIN.tr_end_date, dbo.REG_MAIN.tr_end_time, dbo.REG_MAIN.date, dbo.REG_MAIN.uved_time, dbo.REG_MAIN.ncar, dbo.REG_SUB.ids, dbo.REG_SUB.nkont as nkont, dbo.REG_SUB.sub_id, dbo.CONTACT.name, dbo.CONTACT.inn, ",
        "dbo.CONTACT.email, dbo.CONTACT.ndog, dbo.REG_MAIN.postdate FROM dbo.REG_MAIN INNER JOIN ",
        "dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id INNER JOIN ",
        "dbo.CONTACT ON dbo.REG_SUB.receiver = dbo.CONTACT.contact",
        " WHERE (dbo.REG_MAIN.propusk = @PID)"
        ).ToLower

        ''' <summary>
        ''' This selects registrations whose propusk is empty within the postdate window, using the
        ''' same column set as the by-pass query plus f_into.
        ''' </summary>
        Friend Shared Q_AltaSVHGetDispetcherInfoByNullPassID As String = String.Concat(
        "SELECT dbo.REG_MAIN.propusk, dbo.REG_MAIN.f_into, dbo.REG_MAIN.tcmr_tp,dbo.REG_MAIN.tcmr, isnull(dbo.REG_SUB.cmr,dbo.REG_MAIN.tcmr) as tir, dbo.REG_SUB.sub_date, ",
        "dbo.REG_MAIN.tr_end_date, dbo.REG_MAIN.tr_end_time, dbo.REG_MAIN.date, dbo.REG_MAIN.uved_time, dbo.REG_MAIN.ncar, dbo.REG_SUB.ids,  ",
        "dbo.REG_SUB.nkont as nkont, dbo.REG_SUB.sub_id, dbo.CONTACT.name, dbo.CONTACT.inn, dbo.CONTACT.email, dbo.CONTACT.ndog, dbo.REG_MAIN.postdate ",
        "FROM dbo.REG_MAIN INNER JOIN dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id ",
        "INNER JOIN dbo.CONTACT ON dbo.REG_SUB.receiver = dbo.CONTACT.contact WHERE (dbo.REG_MAIN.propusk = '')" &
        " and (dbo.REG_MAIN.postdate > @PD  and dbo.REG_MAIN.postdate <= @LCD)"
        ).ToLower

        ''' <summary>
        ''' g35ost and g35out are summed across all JR_SVH rows of the key, with one result row per
        ''' distinct exit date, time, ndo1 and postdate.
        ''' </summary>
        Friend Shared Q_AltaSVHGetStorageExitInfoByConsigmentID As String = String.Concat(
        "SELECT dbo.REG_OST1.date_v,dbo.REG_OST1.timeout,sum(dbo.JR_SVH.g35ost) as g35ost,sum(dbo.JR_SVH.g35out) as g35out,dbo.JR_SVH.key_id,dbo.REG_OST1.ndo1,dbo.REG_OST1.postdate FROM dbo.JR_SVH INNER JOIN ",
        "dbo.REG_OST1 ON dbo.JR_SVH.key_id = dbo.REG_OST1.key_id",
        " where dbo.REG_OST1.key_id=@PID group by dbo.REG_OST1.date_v,dbo.REG_OST1.timeout,dbo.JR_SVH.key_id,dbo.REG_OST1.ndo1,dbo.REG_OST1.postdate"
        ).ToLower

        Friend Shared Q_AltaSVHGetGTDEDmsg As String = "select * from ED2Msgs where messagetype='CMN.13014' and PreparationDateTime >=  @PD and PreparationDateTime <= @pdt".ToLower
#End Region
#Region "СВХ Попытка №5 для АЛТЫ'"
        ''' <summary>
        ''' %tblname% and %id% are text tokens replaced before use. The parentheses let the text be
        ''' embedded as a scalar subquery, and isnull makes an empty table give 0.
        ''' </summary>
        Friend Shared Q_AltaSVHPostPassGetID As String = "(SELECT isnull(max(%tblname%.%id%),0) from %tblname%)".ToLower
        ''' <summary>
        ''' This is the generic form of the existence checks below. A returned row means the id is
        ''' already stored.
        ''' </summary>
        Friend Shared Q_AltaSVHPostIsNew As String = "select TOP 1 %id% from %tblname% where %id%=@id".ToLower
        Friend Shared Q_AltaSVHPostPassIsNew As String = "select TOP 1 id from prop_ent where id=@id".ToLower
        Friend Shared Q_AltaSVHPostPassInsert As String = "insert into prop_ent (id,nid,dateen,timeen,ncar,truck,trailer,ntir,dtir,new1,drv_man,contact,rec,aim,area_id, pplace,area_id_n, pplace_n, f_tent,f_plomb, f_radio, posted, postdate,goods) values (@id,@nid,@dateen,@timeen,@ncar,@truck,@trailer,@ntir,@dtir,@new1,@drv_man,@contact,@rec,@aim,@area_id, @pplace,@area_id_n, @pplace_n, @f_tent,@f_plomb, @f_radio, @posted, @postdate,@goods)".ToLower


        Friend Shared Q_AltaSVHPostPassPartionInsert As String = "insert into PROP_ENT1_SUB (main_id,sub_id,sub_tp,trec,tname,sub_date) values (@main_id,@sub_id,@sub_tp,@trec,@tname,@sub_date)".ToLower
        ''' <summary>
        ''' It writes the same columns as Q_AltaSVHPostPassInsert except nid, keyed by id.
        ''' </summary>
        Friend Shared Q_AltaSVHPostPassUpdate As String = "Update prop_ent  Set dateen=@dateen,timeen=@timeen,ncar=@ncar,truck=@truck,trailer=@trailer,ntir=@ntir,dtir=@dtir,goods=@goods,new1=@new1,drv_man=@drv_man,contact=@contact,rec=@rec,aim=@aim,area_id=@area_id, pplace=@pplace,area_id_n=@area_id_n, pplace_n=@pplace_n, f_tent=@f_tent,f_plomb=@f_plomb, f_radio=@f_radio, posted=@posted, postdate=@postdate where id=@id".ToLower
        ''' <summary>
        ''' Every sub row of the pass gets the same values, because the WHERE matches on main_id
        ''' alone.
        ''' </summary>
        Friend Shared Q_AltaSVHPostPassPartionUpdate As String = "update PROP_ENT1_SUB Set sub_id=@sub_id,sub_tp=@sub_tp,trec=@trec,tname=@tname where main_id=@main_id".ToLower
        ''' <summary>
        ''' This removes all sub rows of a pass, so they can be inserted again in full.
        ''' </summary>
        Friend Shared Q_AltaSVHPostPassPartionClear As String = "delete from PROP_ENT1_SUB where main_id=@id".ToLower


        ''' <summary>
        ''' Registrations are matched by pass number rather than by id.
        ''' </summary>
        Friend Shared Q_AltaSVHPostPassRegisterIsNew As String = "select TOP 1 id from reg_main where propusk=@propusk".ToLower
        Friend Shared Q_AltaSVHPostPassRegisterInsert As String = "insert into reg_main (id,pnid,propusk,[date],uved_time,ncar,car_type,new1,drv_man,drv_man_post,iarea_id, iplace, tcmr_tp, tcmr, tcmr_date,uved_type,nlic) values (@id,@pnid,@propusk,@date,@uved_time,@ncar,@car_type,@new1,@drv_man,@drv_man_post,@iarea_id, @iplace, @tcmr_tp, @tcmr,@tcmr_date,@uved_type,@nlic)".ToLower
        Friend Shared Q_AltaSVHPostPassRegisterPartionInsert As String = "insert into reg_SUB (main_id,sub_id,sub_tp,receiver,rname,cmr_tp,cmr,[cmr_date], [key_id],ids,guid_sub,tnved,goods,price,curr,[weight],packs,price_f,weight_f,packs_f) values (@main_id,@sub_id,@sub_tp,@receiver,@rname,@cmr_tp,@cmr,@cmr_date, @key_id,@ids,@guid_sub,@tnved,@goods,@price,@curr,@weight,@packs,@price_f,@weight_f,@packs_f)".ToLower
        Friend Shared Q_AltaSVHPostPassRegisterGoodInsert As String = "insert into reg_SUB1 (main_id,[key_id],ids,type_doc,invtnved,igoods,invprice,invcurr,invweight,invpacks) values (@main_id,@key_id,@ids,@type_doc,@invtnved,@igoods,@invprice,@invcurr,@invweight,@invpacks)".ToLower


        Friend Shared Q_AltaSVHGetPassIDByConsigmentID As String = "SELECT TOP 1 dbo.REG_MAIN.propusk, dbo.REG_SUB.ids FROM dbo.REG_MAIN INNER JOIN dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id WHERE (dbo.REG_SUB.ids = @CID)".ToLower
        Friend Shared Q_AltaSVHGetConsigmentIDByDOID As String = "SELECT TOP 1 [ids],[ndo1] FROM [dbo].[REG_AKT1]  WHERE (ndo1 = @CID)".ToLower

        Friend Shared Q_AltaSVHGetFlagIntoByConsigmentID As String = "SELECT TOP 1 dbo.REG_MAIN.f_into, dbo.REG_SUB.ids FROM dbo.REG_MAIN INNER JOIN dbo.REG_SUB ON dbo.REG_MAIN.id = dbo.REG_SUB.main_id WHERE (dbo.REG_SUB.ids = @CID)".ToLower



        ''' <summary>
        ''' LIKE is used, so any wildcard in the bound value widens the match.
        ''' </summary>
        Friend Shared Q_AltaSVHGetContactIDByINN As String = "SELECT TOP 1 [contact] FROM [dbo].[contact] WHERE (inn Like @inn)".ToLower
        Friend Shared Q_AltaSVHGetContactNameByID As String = "SELECT TOP 1 name FROM [dbo].[contact] WHERE ([contact] = @id)".ToLower

        ''' <summary>
        ''' Contacts without an INN are skipped, and rows are sorted by INN.
        ''' </summary>
        Friend Shared Q_AltaSVHGetContactData As String = "SELECT inn, name FROM dbo.CONTACT WHERE (inn <> '') AND (postdate >= @filterdate) ORDER BY inn".ToLower

#End Region
        ''' <summary>
        ''' SCOPE_IDENTITY gives the identity created by an insert in the same scope, so it yields a
        ''' value only when it runs in the same batch as that insert.
        ''' </summary>
        Friend Shared Q_SELECT_SCOPE_IDENTITY As String = "SELECT SCOPE_IDENTITY()".ToLower

    End Class



    Public Class Support
        ''' <summary>
        ''' This returns the prefix that replaces [#EDBlobDB#]: either "" or "[name].". The cached
        ''' value is used when one is stored, and otherwise paramdata is queried and the result
        ''' stored under DataBaseID. _traceInfo is ByRef, so the caller receives every appended
        ''' trace line.
        ''' </summary>
        Protected Friend Shared Function GetAltaEDBlobDB(ByVal DataBaseID As String, ByRef connection As SqlConnection, Optional ByRef _traceInfo As String = "") As String
            Dim EDBlobDB As String = ""

            _traceInfo &= vbCrLf & "Получаем значение базу данных для таблыцы EDmsgsXML для " & DataBaseID


            ' Each cached database ID and its prefix are written to the trace before the lookup.
            For Each g In TempDBList
                _traceInfo &= vbCrLf & g.Key & "|" & g.Value._EDBlobDB
            Next


            ' A fresh Temp stands in when the ID is not cached yet. When the ID is cached, the
            ' stored instance itself is used and later updated in place.
            Dim Temp As New Temp

            If TempDBList.ContainsKey(DataBaseID) Then
                Temp = TempDBList.Item(DataBaseID)
            End If


            ' In VB a String compared with Nothing is also equal when empty. A cached empty prefix
            ' therefore counts as missing, and paramdata is queried again on the next call.
            If Not Temp._EDBlobDB = Nothing Then
                _traceInfo &= vbCrLf & "Значение из памяти"
                EDBlobDB = Temp._EDBlobDB

            Else


                Dim cmd As New SqlCommand(SQLRequest.Q_GetEDBlobDB, connection)

                _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & cmd.CommandText

                ' The caller's connection is opened only when needed, and it is not closed here.
                If Not connection.State = ConnectionState.Open Then
                    connection.Open()
                End If
                Using reader As SqlDataReader = cmd.ExecuteReader()

                    While reader.Read()
                        _traceInfo &= vbCrLf & "Получение идентификатора БД c edmsgsXML"
                        ' Example: value EdBlob gives "[EdBlob].", so "[#EDBlobDB#]dbo.EDMsgsXML"
                        ' becomes "[EdBlob].dbo.EDMsgsXML". When no row is returned, the prefix
                        ' stays "", and the tables resolve in the current database.
                        EDBlobDB = If(reader.Item("value") = Nothing, "", "[" & reader.Item("value").ToString & "].")
                        _traceInfo &= vbCrLf & "идентификатора БД c edmsgsXML - " & EDBlobDB
                        _traceInfo &= vbCrLf & "Процедура отработала"
                    End While

                    ' The result is stored even when it is empty. The ContainsKey branch keeps Add
                    ' from throwing on an existing key.
                    Temp._EDBlobDB = EDBlobDB

                    If TempDBList.ContainsKey(DataBaseID) Then
                        TempDBList(DataBaseID) = Temp
                    Else
                        TempDBList.Add(DataBaseID, Temp)
                    End If

                End Using
            End If
            Return EDBlobDB
        End Function

        ''' <summary>
        ''' This returns one XmlDocument per message row of the types in
        ''' FTSLib.EDMessageTypesEndCodes for a registration number.
        ''' </summary>
        Protected Friend Shared Function GetAltaEDDocsByGTDNumber(ByVal DataBaseID As String, ByRef connection As SqlConnection, ByVal GTDNumber As String, Optional ByRef _traceInfo As String = "") As List(Of Xml.XmlDocument)
            _traceInfo &= vbCrLf & "ПОЛУЧЕНИЕ ДАННЫХ ИЗ АЛЬТЫ ГТД" & GTDNumber
            ' The prefix is resolved before the number is checked, so even an empty number can
            ' trigger the paramdata query.
            Dim EDBlobDB As String = GetAltaEDBlobDB(DataBaseID, connection, _traceInfo)
            Dim result As New List(Of Xml.XmlDocument)


            ' A null or empty number returns an empty list without running the message query.
            If Not String.IsNullOrEmpty(GTDNumber) Then

                Dim SQLreq = SQLRequest.Q_GetMsgsByGTDNUMSimple.Replace("[#EDBlobDB#]", EDBlobDB)


                ' @MT is replaced as text. The four codes become "( 'CMN.11043', 'CMN.11010',
                ' 'CMN.11033', 'CMN.11101')", so the clause reads "MessageType IN ( 'CMN.11043',
                ' ...)". GTDNumber itself is bound as a parameter.
                Dim cmd As New SqlCommand(SQLreq.Replace("@MT", "(" & String.Join(",", From msgs In FTSLib.EDMessageTypesEndCodes Select " '" & msgs & "'")) & ")", connection)

                ' The timeout is 240 seconds.
                cmd.CommandTimeout = 240
                cmd.Parameters.AddWithValue("@RegNUM", GTDNumber)

                If Not connection.State = ConnectionState.Open Then
                    connection.Open()
                End If
                _traceInfo &= vbCrLf & "ТЕКСТ Запроса GetAltaEDDocsByGTDNumber" & cmd.CommandText
                _traceInfo &= vbCrLf & "ТЕКСТ RegNUM" & GTDNumber
                Dim reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    _traceInfo &= vbCrLf & "RegNUM" & reader.Item("RegNUM").ToString()
                    ' The row is passed to AltaSQLConnection.GetXMLDocument while the reader is
                    ' positioned on it, so each loop pass yields one document.
                    Dim xmldoc = AltaSQLConnection.GetXMLDocument(reader, 0)
                    result.Add(xmldoc)
                End While

                If result.Count = 0 Then
                    _traceInfo &= vbCrLf & "НИЧЕГО НЕ НАЙДЕНО"
                End If
                ' The reader must be closed before the same connection can run another command.
                reader.Close()
            Else
                Return result
            End If
            Return result
        End Function

    End Class

    Public Class FTSLib
        Public Shared EDMessageTypesEndCodes As IEnumerable(Of String) = {"CMN.11043", "CMN.11010", "CMN.11033", "CMN.11101"}
    End Class

    Partial Public Class Temp
        ''' <summary>
        ''' Holds the bracketed prefix that GetAltaEDBlobDB caches per database ID in TempDBList.
        ''' </summary>
        Protected Friend _EDBlobDB As String
        Protected Friend _svhEDBlobDB As String
    End Class

End Class
End Namespace
