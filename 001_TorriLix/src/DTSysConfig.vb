''' <summary>
''' Defines a wide, twenty-seven-column configuration table. It covers email, FTP, database paths
''' and maintenance intervals, SNMP settings, automatic mode and retention periods. Both
''' constructors end in _new, which adds every column in cIndex order. No primary key or defaults
''' are set, so a new row starts with every field null, and config_id is not enforced unique.
''' </summary>
Public Class DTSysConfig
    Inherits ZENVAFENDataTable
    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_sys_config"
        mDT.Columns.Add(cIndex.config_id.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.email_smtp_server.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.email_from_addr.ToString, GetType(System.String))
        ' email_enabled and automode_enabled are Char flags here, whereas DTPlayerValidate stores
        ' its automode_enabled as a Boolean.
        mDT.Columns.Add(cIndex.email_enabled.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.ftp_server.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.ftp_username.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.ftp_password.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.ftp_local_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_location.ToString, GetType(System.String))
        ' The days_keep columns, db_pack_days and db_backup_days are plain Int32 counts. No range
        ' is set, so the table accepts zero or negative values.
        mDT.Columns.Add(cIndex.days_keep_control_log.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.mib_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_backup_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_pack_days.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.db_backup_days.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.scan_minutes.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.log_repository.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.snmp_ver_string.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.snmp_username.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.snmp_password.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.snmp_community.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.snmp_timeout.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.snmp_max_retries.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.automode_enabled.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.max_downloads.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.days_keep_play_count.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.days_keep_download.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.days_keep_admin.ToString, GetType(System.Int32))
    End Sub
#Region "Indexing"
    ''' <summary>
    ''' There are twenty-seven members, ordinals 0 to 26, matching the Add order. Inserting a member
    ''' mid-list shifts every later ordinal, so any Columns(cIndex...) lookup by position must stay
    ''' in step with _new.
    ''' </summary>
    Public Enum cIndex
        config_id
        email_smtp_server
        email_from_addr
        email_enabled
        ftp_server
        ftp_username
        ftp_password
        ftp_local_path
        db_location
        days_keep_control_log
        mib_path
        db_backup_path
        db_pack_days
        db_backup_days
        scan_minutes
        log_repository
        snmp_ver_string
        snmp_username
        snmp_password
        snmp_community
        snmp_timeout
        snmp_max_retries
        automode_enabled
        max_downloads
        days_keep_play_count
        days_keep_download
        days_keep_admin
    End Enum
#End Region
End Class
