''' <summary>
''' Holds process-wide state as public shared fields that other code reads and writes directly:
''' login credentials, mailbox and account details, licence status, database type, scheduled backup
''' settings, company contact details, version and update information, and a GST rate. Most fields
''' are strings that start empty and are filled in elsewhere. The host name and IP address are the
''' exceptions: they are computed once, when the class is first touched.
''' </summary>
Public Class AppPublicVariables
    '*************************************************************************************************************************************************************
    'Connector Variables
    '*************************************************************************************************************************************************************
    Public Shared pstrUserID As String = ""
    Public Shared pstrPassword As String = ""
    Public Shared pstrMailboxID As String = ""
    Public Shared pstrCRNumber As String = ""
    Public Shared pstrAccountType As String = ""
    Public Shared pstrMessageStatus As String = ""
    Public Shared pstrLicenceExpired As String = ""
    Public Shared pstrLicenceExpiredDate As String = ""
    Public Shared pstrDatabaseType As String = ""
    ''' <summary>
    ''' This field is a Date despite its prefix, so until it is assigned it holds the Date default
    ''' of midnight on 1 January of year 1.
    ''' </summary>
    Public Shared mbolScheduleBackupTime As Date
    Public Shared mbolBackupInstance As Boolean = False
    Public Shared mbolScheduleBackupPath As String = ""
    Public Shared mbolExitBackup As Boolean = False
    Public Shared pbolIsTS As Boolean = False
    ''' <summary>
    ''' Shared initializers run in declaration order, so this host name is already set when the IP
    ''' lookup on the next line uses it.
    ''' </summary>
    Public Shared pstrUserLastLoginHostName As String = System.Net.Dns.GetHostName()
    ''' <summary>
    ''' Only the first address the DNS lookup returns is kept. A failed lookup throws during type
    ''' initialization, so the first access to any field of this class fails with a
    ''' TypeInitializationException.
    ''' </summary>
    Public Shared pstrUserLastLoginHostIP As String = System.Net.Dns.GetHostByName(pstrUserLastLoginHostName).AddressList(0).ToString()
    Public Shared pstrAppVersion As String = ""
    Public Shared pstrAppCompanyPhone As String = ""
    Public Shared pstrAppCompanyFax As String = ""
    Public Shared pstrAppCompanyEmail As String = ""
    Public Shared pstrAppCompanyURL As String = ""

    ''' <summary>
    ''' The interval is stored as text, so callers must parse it into a number themselves.
    ''' </summary>
    Public Shared pstrAppUpdateTimerIntervalMin As String = ""
    Public Shared pstrNewCustomUpdateVersion As String = ""
    Public Shared pstrNewAppUpdateVersion As String = ""
    Public Shared pstrGSTRate As String = ""
    '*************************************************************************************************************************************************************
End Class
