' Declares the members a service object must provide for managing tags and groups, database, alarm
' database, alarm notification, report, recipe, security and user settings, options, licensing,
' OPC browsing, live and historical data subscriptions, tag writes and alarm acknowledgement. Most
' operations come in pairs: a plain member, and a Secure member that puts SecUserName and
' SecPasswordEncrypted first. Where the plain member returns a Boolean, a single value or nothing,
' the Secure one usually returns a String() or Object(). Most configurable categories repeat one
' layout: add, remove, remove many, list names, set and get parameter values, CSV export and
' import with a header string, and saving or loading a configuration file. The Imports line lets
' types from OPCSystemsInterface.OPCSystemsDelegates appear unqualified in the signatures below.
Imports OPCSystemsInterface.OPCSystemsDelegates

''' <summary>
''' A class that Implements this interface must supply every member listed here, including the event
''' and the properties. Adding, removing or changing one signature therefore forces a matching
''' change in each implementing class and in each client built against it. A plain member and its
''' Secure twin are separate members, so an implementer writes both, and the types do not tie one to
''' the other.
''' </summary>
Public Interface IOPCSystems
	'Composite Methods 
	Function SecureSetAndGetOPCSystemsObject(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ObjectName As String, ByVal Value As Object) As Object()
	''' <summary>
	''' GetOPCSystemsObject and SetOPCSystemsObject address a value by ObjectName and carry it as
	''' Object, so the caller and the implementer must agree on its runtime type. The setter reports
	''' through a Boolean, SecureSetOPCSystemsObject through a String(), and the combined secure
	''' set-and-get returns an Object().
	''' </summary>
	Function GetOPCSystemsObject(ByVal ObjectName As String) As Object
	''' <summary>
	''' The secure getter returns Object() where the plain getter returns a single Object. Code that
	''' switches from one to the other must handle an array result instead of a single value.
	''' </summary>
	Function SecureGetOPCSystemsObject(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ObjectName As String) As Object()
	Function SetOPCSystemsObject(ByVal ObjectName As String, ByVal Value As Object) As Boolean
	Function SecureSetOPCSystemsObject(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ObjectName As String, ByVal Value As Object) As String()
	''' <summary>
	''' MessageArrived is the only event declared here. An implementing class raises it, and each
	''' subscriber's handler signature is fixed by MessageArrivedHandler, so changing that delegate
	''' changes every handler attached to this event.
	''' </summary>
	Event MessageArrived As MessageArrivedHandler
	'*****************************************************************
	Sub LogSystemStatus()
	''' <summary>
	''' LogSystemStatus and ResetSystemStatus take no arguments and return nothing, so any status
	''' they act on is held by the implementer rather than passed in or returned.
	''' </summary>
	Sub ResetSystemStatus()
	'*****************************************************************
	'Version Control
	Function GetVersion() As Integer
	'******************************************************************************
	' Licensing
	Function GetLicenseString() As String
	''' <summary>
	''' The nine per-feature license getters take no arguments and each returns a Boolean, while
	''' GetLicenseString above returns text. None of the licensing members has a Secure variant, so
	''' all of them can be called without a user name and password.
	''' </summary>
	Function GetOPCAlarmLicense() As Boolean
	Function GetOPCTrendLicense() As Boolean
	Function GetOPCDatabaseLicense() As Boolean
	Function GetOPCReportLicense() As Boolean
	Function GetOPCControlsLicense() As Boolean
	Function GetOPCRouteLicense() As Boolean
	Function GetOPCWebControlsLicense() As Boolean
	Function GetOPCRecipeLicense() As Boolean
	Function GetOPCMobileLicense() As Boolean
	''' <summary>
	''' GetFullyLicensed is a separate member from the per-feature getters, and nothing in the types
	''' makes its result agree with theirs.
	''' </summary>
	Function GetFullyLicensed() As Boolean
	''' <summary>
	''' ReScanLicense returns nothing, so to see any change it causes, a caller reads the getters
	''' above again after it returns.
	''' </summary>
	Sub ReScanLicense()

	''' <summary>
	''' ReturnHosts and GetAllAlarmGroups take no filter and return a String() of names. Their
	''' Secure forms add only the credential pair and keep the same String() return type.
	''' </summary>
	Function ReturnHosts() As String()
	Function SecureReturnHosts(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	Function GetAllAlarmGroups() As String()
	Function SecureGetAllAlarmGroups(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	'*** Tags ***
	Function AddTag(ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	''' <summary>
	''' In the tag and group members, ReferenceGroup is Optional with a default of "", so a call
	''' that omits it and a call that passes "" reach the implementer with the same argument.
	''' SecureAddTag returns a String() where AddTag returns a Boolean.
	''' </summary>
	Function SecureAddTag(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' RemoveTag and SecureRemoveTag split results the same way as AddTag and SecureAddTag: a
	''' Boolean for the plain form and a String() for the secure one. A caller checking success must
	''' therefore test different result types for the two forms.
	''' </summary>
	Function RemoveTag(ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	Function SecureRemoveTag(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' RemoveTags takes TagNames and ReferenceGroups as two separate arrays, and neither is
	''' Optional. A caller must pass both even when every tag sits in the same group, and the types
	''' do not require the two arrays to be the same length.
	''' </summary>
	Function RemoveTags(ByVal TagNames As String(), ByVal ReferenceGroups As String()) As Boolean
	Function SecureRemoveTags(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal TagNames As String(), ByVal ReferenceGroups As String()) As String()
	''' <summary>
	''' GetTagNames lists names under one optional ReferenceGroup. GetParameterNames, by contrast,
	''' takes a single FullTagPath instead of a name plus a group, and it has no Secure variant.
	''' </summary>
	Function GetTagNames(Optional ByVal ReferenceGroup As String = "") As String()
	Function SecureGetTagNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, Optional ByVal ReferenceGroup As String = "") As String()
	Function GetParameterNames(ByVal FullTagPath As String) As String()
	''' <summary>
	''' GetTagAndParameterNames takes the same optional ReferenceGroup as GetTagNames. Its Secure
	''' form adds only the credential pair and keeps the String() result.
	''' </summary>
	Function GetTagAndParameterNames(Optional ByVal ReferenceGroup As String = "") As String()
	Function SecureGetTagAndParameterNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' The trend point listings take the same optional ReferenceGroup as GetTagNames.
	''' GetTrendPointTagNames has a Secure variant, but GetTrendPointParameterNames on the line
	''' after it does not.
	''' </summary>
	Function GetTrendPointTagNames(Optional ByVal ReferenceGroup As String = "") As String()
	Function SecureGetTrendPointTagNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' GetTrendPointParameterNames needs a TagName as well as the optional group, and it returns a
	''' String().
	''' </summary>
	Function GetTrendPointParameterNames(ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' History tag names are looked up by DBGroup rather than by ReferenceGroup, and DBGroup here
	''' is required. Of the two history lookups, only this DBGroup form has a Secure variant.
	''' </summary>
	Function GetHistoryTagNames(ByVal DBGroup As String) As String()
	Function SecureGetHistoryTagNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBGroup As String) As String()
	''' <summary>
	''' GetHistoryTagNames_FromTagPath takes both a FullTagPath and a LocalTagPath, as two strings
	''' with no default.
	''' </summary>
	Function GetHistoryTagNames_FromTagPath(ByVal FullTagPath As String, ByVal LocalTagPath As String) As String()
	'*** Parameters ***
	Function SetTag_Parameter_Values(ByVal Parameters As String(), ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	''' <summary>
	''' SetTag_Parameter_Values passes Parameters, ParameterTypes and Values as three separate
	''' arrays, followed by the target TagName. Nothing in the types makes the arrays the same
	''' length or ties an entry in one to an entry in another. The Secure form returns a String()
	''' where the plain one returns a Boolean.
	''' </summary>
	Function SecureSetTag_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Parameters As String(), ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' The single-value form takes one Parameter, one ParameterType and one Value. Because Value is
	''' Object, the compiler does not check its runtime type against the chosen ParameterType.
	''' </summary>
	Function SetTag_Parameter_Value(ByVal Parameter As String, ByVal ParameterType As String, ByVal Value As Object, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	Function SecureSetTag_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Parameter As String, ByVal ParameterType As String, ByVal Value As Object, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' Tags are the only category here with two lookup lists, GetTag_Parameter_Strings and
	''' GetTag_ParameterType_Strings. Every other category exposes just a ParameterType list, and
	''' its setters take no Parameter argument. Neither tag list has a Secure form.
	''' </summary>
	Function GetTag_Parameter_Strings() As String()
	Function GetTag_ParameterType_Strings() As String()
	''' <summary>
	''' GetTag_Parameter_Value returns one Object for a Parameter and ParameterType pair. Its Secure
	''' form returns Object() instead of a single Object.
	''' </summary>
	Function GetTag_Parameter_Value(ByVal Parameter As String, ByVal ParameterType As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object
	Function SecureGetTag_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Parameter As String, ByVal ParameterType As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object()
	''' <summary>
	''' GetTag_Parameter_Values takes a Parameter but no ParameterType, and it returns Object().
	''' </summary>
	Function GetTag_Parameter_Values(ByVal Parameter As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object()
	Function SecureGetTag_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Parameter As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object()
	''' <summary>
	''' GetAllTag_Parameter_Values takes neither a Parameter nor a ParameterType, only the tag and
	''' optional group. Both it and its Secure form return Object().
	''' </summary>
	Function GetAllTag_Parameter_Values(ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object()
	Function SecureGetAllTag_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal TagName As String, Optional ByVal ReferenceGroup As String = "") As Object()
	'*** Import/Export CSV
	Function GetCSVTagStrings() As String()
	''' <summary>
	''' SecureGetCSVTagStrings, like GetCSVTagStrings, takes no filter and returns a String().
	''' </summary>
	Function SecureGetCSVTagStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	''' <summary>
	''' GetCSVTagStringsByGroup narrows the export by ReferenceGroupPath. That argument is required
	''' here, not Optional as ReferenceGroup is in the other tag members.
	''' </summary>
	Function GetCSVTagStringsByGroup(ByVal ReferenceGroupPath As String) As String()
	Function SecureGetCSVTagStringsByGroup(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReferenceGroupPath As String) As String()

	'*******************************************
	'*** Groups ***
	Function AddGroup(ByVal GroupName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	''' <summary>
	''' The group members mirror the tag members, with GroupName in place of TagName and the same
	''' Optional ReferenceGroup. Each plain form returns a Boolean and each Secure form a String().
	''' </summary>
	Function SecureAddGroup(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String, Optional ByVal ReferenceGroup As String = "") As String()
	Function RemoveGroup(ByVal GroupName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	Function SecureRemoveGroup(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' RemoveGroups, like RemoveTags, takes names and reference groups as two required arrays whose
	''' lengths the types do not tie together.
	''' </summary>
	Function RemoveGroups(ByVal GroupNames As String(), ByVal ReferenceGroups As String()) As Boolean
	Function SecureRemoveGroups(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupNames As String(), ByVal ReferenceGroups As String()) As String()
	''' <summary>
	''' RenameGroup takes OldGroupName and NewGroupName in one call under a single ReferenceGroup.
	''' The signature offers no way to name a different ReferenceGroup for the renamed group.
	''' </summary>
	Function RenameGroup(ByVal OldGroupName As String, ByVal NewGroupName As String, Optional ByVal ReferenceGroup As String = "") As Boolean
	Function SecureRenameGroup(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal OldGroupName As String, ByVal NewGroupName As String, Optional ByVal ReferenceGroup As String = "") As String()
	Function GetGroupNames(Optional ByVal ReferenceGroup As String = "") As String()
	Function SecureGetGroupNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, Optional ByVal ReferenceGroup As String = "") As String()
	''' <summary>
	''' GetTrendPointGroupNames uses the same optional ReferenceGroup as GetGroupNames and returns a
	''' String().
	''' </summary>
	Function GetTrendPointGroupNames(Optional ByVal ReferenceGroup As String = "") As String()
	Function SecureGetTrendPointGroupNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, Optional ByVal ReferenceGroup As String = "") As String()
	'*******************************************
	' Global Clear
	Sub DeleteAllTags()
	''' <summary>
	''' DeleteAllTags is a Sub with no arguments, so the plain call gives the caller no result to
	''' check. SecureDeleteAllTags returns a String() that the caller can inspect.
	''' </summary>
	Function SecureDeleteAllTags(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	'*******************************************
	' Import/Export Choices
	Sub SaveConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' SaveConfiguration and LoadConfiguration take a file path and return nothing, while their
	''' Secure forms return String(). The types keep no link between this path argument and the
	''' TagConfigurationFilePath or LastUsedTagConfigurationFilePath properties further down.
	''' </summary>
	Function SecureSaveConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImport(ByVal TagStrings As String()) As String
	''' <summary>
	''' CSVImport returns one String for the whole TagStrings batch, while SecureCSVImport returns a
	''' String().
	''' </summary>
	Function SecureCSVImport(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal TagStrings As String()) As String()
	''' <summary>
	''' CSVHeaderString takes no arguments and has no Secure form.
	''' </summary>
	Function CSVHeaderString() As String


	'*********************************************************************************************
	' Indusoft DB Interface
	'*** Databases ***
	Function AddDB(ByVal DBName As String) As Boolean
	''' <summary>
	''' The database category repeats the tag layout without groups. DBName identifies an entry
	''' directly, so no member in this block takes a ReferenceGroup.
	''' </summary>
	Function SecureAddDB(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As String()
	Function RemoveDB(ByVal DBName As String) As Boolean
	Function SecureRemoveDB(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As String()
	''' <summary>
	''' RemoveDBs takes one array of names, unlike RemoveTags, which also needs a separate array of
	''' groups.
	''' </summary>
	Function RemoveDBs(ByVal DBNames As String()) As Boolean
	Function SecureRemoveDBs(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBNames As String()) As String()
	Function GetDBNames() As String()
	Function SecureGetDBNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	''' <summary>
	''' SetDB_Parameter_Values takes ParameterTypes and Values as separate arrays with DBName last,
	''' and the types do not make the two arrays the same length. There is no Parameter argument,
	''' unlike the tag setter.
	''' </summary>
	Function SetDB_Parameter_Values(ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal DBName As String) As Boolean
	Function SecureSetDB_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal DBName As String) As String()
	Function SetDB_Parameter_Value(ByVal ParameterType As String, ByVal Value As Object, ByVal DBName As String) As Boolean
	Function SecureSetDB_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal DBName As String) As String()
	''' <summary>
	''' GetDB_ParameterType_Strings takes no arguments and has no Secure form, so the list it
	''' returns is not selected by a database name.
	''' </summary>
	Function GetDB_ParameterType_Strings() As String()
	''' <summary>
	''' GetDB_Parameter_Value returns a single Object, while its Secure form returns Object().
	''' </summary>
	Function GetDB_Parameter_Value(ByVal ParameterType As String, ByVal DBName As String) As Object
	Function SecureGetDB_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal DBName As String) As Object()
	''' <summary>
	''' GetDB_Parameter_Values takes only the DBName and returns Object(), in the same way as
	''' GetAllTag_Parameter_Values does for a tag.
	''' </summary>
	Function GetDB_Parameter_Values(ByVal DBName As String) As Object()
	Function SecureGetDB_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As Object()
	'*** Import/Export CSV
	Function GetCSVDBStrings() As String()
	''' <summary>
	''' The CSV export for databases takes no filter, unlike the tag export, which has a by-group
	''' form.
	''' </summary>
	Function SecureGetCSVDBStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	' Import/Export Choices
	Sub SaveDBConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' The database configuration file members follow the tag pattern: plain Subs that return
	''' nothing and Secure Functions that return String().
	''' </summary>
	Function SecureSaveDBConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadDBConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadDBConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImportDBs(ByVal DBStrings As String()) As String
	''' <summary>
	''' CSVImportDBs returns a single String and its Secure form a String(). CSVDBHeaderString takes
	''' no arguments.
	''' </summary>
	Function SecureCSVImportDBs(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBStrings As String()) As String()
	Function CSVDBHeaderString() As String

	'*********************************************************************************************
	' Indusoft Security Interface

	Function SecureAddSecurity(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String) As String()
	''' <summary>
	''' The security block has no plain members for add, remove, list, set, get, CSV export, save or
	''' load. Each of those requires SecUserName and SecPasswordEncrypted, and only
	''' GetSecurity_ParameterType_Strings and CSVSecurityHeaderString can be called without them.
	''' </summary>
	Function SecureRemoveSecurity(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String) As String()
	''' <summary>
	''' SecureRemoveSecurities names its array parameter GroupName in the singular, although it is a
	''' String() holding several names for one call.
	''' </summary>
	Function SecureRemoveSecurities(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String()) As String()
	Function SecureGetSecurityNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	''' <summary>
	''' Security entries are addressed by GroupName. The set members take ParameterTypes and Values
	''' as separate arrays, or a single type and value, and return String().
	''' </summary>
	Function SecureSetSecurity_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal GroupName As String) As String()
	Function SecureSetSecurity_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal GroupName As String) As String()
	''' <summary>
	''' GetSecurity_ParameterType_Strings needs no credentials, so a client can fetch the list of
	''' settable types before it calls any Secure member.
	''' </summary>
	Function GetSecurity_ParameterType_Strings() As String()
	''' <summary>
	''' SecureGetSecurity_Parameter_Value and SecureGetSecurity_Parameter_Values both return
	''' Object(). The first narrows the result by one ParameterType, and the second takes only the
	''' GroupName.
	''' </summary>
	Function SecureGetSecurity_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal GroupName As String) As Object()
	Function SecureGetSecurity_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal GroupName As String) As Object()
	''' <summary>
	''' The security CSV export needs credentials and takes no filter.
	''' </summary>
	Function SecureGetCSVSecurityStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	' Import/Export Choices
	Function SecureSaveSecurityConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	''' <summary>
	''' Security configuration save and load exist only as Secure members returning String(). Unlike
	''' tags and databases, there is no plain Sub form.
	''' </summary>
	Function SecureLoadSecurityConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function SecureCSVImportSecurities(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal SecurityStrings As String()) As String()
	''' <summary>
	''' CSVSecurityHeaderString needs no credentials, while SecureCSVImportSecurities just above
	''' requires them.
	''' </summary>
	Function CSVSecurityHeaderString() As String

	' Indusoft User Interface
	Function SecureAddUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal UserName As String) As String()
	''' <summary>
	''' The user members follow the security layout. SecUserName, the credential argument, and
	''' UserName are separate String parameters, so swapping them still compiles.
	''' </summary>
	Function SecureRemoveUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal UserName As String) As String()
	''' <summary>
	''' SecureRemoveUsers uses the singular name UserName for a String() that carries several names
	''' in one call.
	''' </summary>
	Function SecureRemoveUsers(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal UserName As String()) As String()
	Function SecureGetUserNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	Function SecureSetUser_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal UserName As String) As String()
	Function SecureSetUser_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal UserName As String) As String()
	''' <summary>
	''' GetUser_ParameterType_Strings, like its security counterpart, takes no arguments and no
	''' credentials.
	''' </summary>
	Function GetUser_ParameterType_Strings() As String()
	Function SecureGetUser_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal UserName As String) As Object()
	''' <summary>
	''' SecureGetUser_Parameter_Values takes only the UserName and returns Object(). The
	''' single-value form before it also takes a ParameterType.
	''' </summary>
	Function SecureGetUser_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal UserName As String) As Object()
	Function SecureGetCSVUserStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	'*** Import/Export CSV
	Function SecureCSVImportUsers(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal UserStrings As String()) As String()
	''' <summary>
	''' CSVUserHeaderString is one of the two user members that need no credentials, the other being
	''' GetUser_ParameterType_Strings.
	''' </summary>
	Function CSVUserHeaderString() As String
	' Indusoft Misc. Interface Methods
	Function GetLastUsedSecurityConfigurationFilePath() As String
	''' <summary>
	''' SetLastUsedSecurityConfigurationFilePath has no Secure form, and it takes the new path as a
	''' plain String.
	''' </summary>
	Sub SetLastUsedSecurityConfigurationFilePath(ByVal Value As String)

	'*********************************************************************************************
	' AlarmDB DB Interface
	'*** Databases ***
	Function AddAlarmDB(ByVal DBName As String) As Boolean
	''' <summary>
	''' The alarm database block has the same shape as the database block, member for member, with
	''' AlarmDB in each name and DBName as the key.
	''' </summary>
	Function SecureAddAlarmDB(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As String()
	Function RemoveAlarmDB(ByVal DBName As String) As Boolean
	Function SecureRemoveAlarmDB(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As String()
	''' <summary>
	''' RemoveAlarmDBs takes one array of names. The plain form returns a Boolean and the Secure
	''' form a String().
	''' </summary>
	Function RemoveAlarmDBs(ByVal DBNames As String()) As Boolean
	Function SecureRemoveAlarmDBs(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBNames As String()) As String()
	Function GetAlarmDBNames() As String()
	Function SecureGetAlarmDBNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	''' <summary>
	''' SetAlarmDB_Parameter_Values takes ParameterTypes and Values as two separate arrays whose
	''' lengths the types do not tie together.
	''' </summary>
	Function SetAlarmDB_Parameter_Values(ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal DBName As String) As Boolean
	Function SecureSetAlarmDB_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal DBName As String) As String()
	Function SetAlarmDB_Parameter_Value(ByVal ParameterType As String, ByVal Value As Object, ByVal DBName As String) As Boolean
	Function SecureSetAlarmDB_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal DBName As String) As String()
	''' <summary>
	''' GetAlarmDB_ParameterType_Strings takes no arguments and has no Secure form.
	''' </summary>
	Function GetAlarmDB_ParameterType_Strings() As String()
	''' <summary>
	''' The single-value getter returns one Object, while its Secure form returns Object().
	''' </summary>
	Function GetAlarmDB_Parameter_Value(ByVal ParameterType As String, ByVal DBName As String) As Object
	Function SecureGetAlarmDB_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal DBName As String) As Object()
	Function GetAlarmDB_Parameter_Values(ByVal DBName As String) As Object()
	Function SecureGetAlarmDB_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBName As String) As Object()
	'*** Import/Export CSV
	Function GetCSVAlarmDBStrings() As String()
	''' <summary>
	''' The alarm database CSV export takes no filter, and its Secure form adds only the credential
	''' pair.
	''' </summary>
	Function SecureGetCSVAlarmDBStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	' Import/Export Choices
	Sub SaveAlarmDBConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' Alarm database configuration files use plain Subs and Secure Functions returning String(),
	''' as the database block does.
	''' </summary>
	Function SecureSaveAlarmDBConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadAlarmDBConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadAlarmDBConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImportAlarmDBs(ByVal DBStrings As String()) As String
	''' <summary>
	''' CSVImportAlarmDBs returns one String and its Secure form a String(). The header string
	''' function takes no arguments.
	''' </summary>
	Function SecureCSVImportAlarmDBs(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal DBStrings As String()) As String()
	Function CSVAlarmDBHeaderString() As String

	'*********************************************************************************************
	' Alarm Notification Interface
	'*** Alarm Notification ***
	Function AddAlarmNotification(ByVal Name As String) As Boolean
	''' <summary>
	''' Alarm notification entries are keyed by a parameter called Name rather than a
	''' category-specific name such as DBName. The layout otherwise matches the database block.
	''' </summary>
	Function SecureAddAlarmNotification(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Name As String) As String()
	Function RemoveAlarmNotification(ByVal Name As String) As Boolean
	Function SecureRemoveAlarmNotification(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Name As String) As String()
	''' <summary>
	''' RemoveAlarmNotifications takes a single String() of names, with no group array.
	''' </summary>
	Function RemoveAlarmNotifications(ByVal Names As String()) As Boolean
	Function SecureRemoveAlarmNotifications(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Names As String()) As String()
	Function GetAlarmNotificationNames() As String()
	Function SecureGetAlarmNotificationNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	''' <summary>
	''' SetAlarmNotification_Parameter_Values takes ParameterTypes and Values as separate arrays,
	''' followed by Name.
	''' </summary>
	Function SetAlarmNotification_Parameter_Values(ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal Name As String) As Boolean
	Function SecureSetAlarmNotification_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal Name As String) As String()
	Function SetAlarmNotification_Parameter_Value(ByVal ParameterType As String, ByVal Value As Object, ByVal Name As String) As Boolean
	Function SecureSetAlarmNotification_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal Name As String) As String()
	''' <summary>
	''' GetAlarmNotification_ParameterType_Strings takes no arguments and needs no credentials.
	''' </summary>
	Function GetAlarmNotification_ParameterType_Strings() As String()
	''' <summary>
	''' The single-value getter returns one Object, and its Secure form returns Object().
	''' </summary>
	Function GetAlarmNotification_Parameter_Value(ByVal ParameterType As String, ByVal Name As String) As Object
	Function SecureGetAlarmNotification_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Name As String) As Object()
	Function GetAlarmNotification_Parameter_Values(ByVal Name As String) As Object()
	Function SecureGetAlarmNotification_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Name As String) As Object()
	'*** Import/Export CSV
	Function GetCSVAlarmNotificationStrings() As String()
	''' <summary>
	''' The notification CSV export takes no filter, and its Secure form returns a String() as the
	''' plain one does.
	''' </summary>
	Function SecureGetCSVAlarmNotificationStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	' Import/Export Choices
	Sub SaveAlarmNotificationConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' Notification configuration save and load follow the database pattern: plain Subs and Secure
	''' Functions returning String().
	''' </summary>
	Function SecureSaveAlarmNotificationConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadAlarmNotificationConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadAlarmNotificationConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImportAlarmNotifications(ByVal Strings As String()) As String
	''' <summary>
	''' CSVImportAlarmNotifications takes its batch in a parameter called Strings and returns one
	''' String. Its Secure form returns a String().
	''' </summary>
	Function SecureCSVImportAlarmNotifications(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Strings As String()) As String()
	Function CSVAlarmNotificationHeaderString() As String

	'*********************************************************************************************
	' Report Interface
	'*** Reports ***
	Function AddReport(ByVal ReportName As String) As Boolean
	''' <summary>
	''' The report block follows the database layout with ReportName as the key, and adds
	''' GetReportList.
	''' </summary>
	Function SecureAddReport(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReportName As String) As String()
	Function RemoveReport(ByVal ReportName As String) As Boolean
	Function SecureRemoveReport(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReportName As String) As String()
	''' <summary>
	''' RemoveReports takes one String() of names. The plain form returns a Boolean and the Secure
	''' form a String().
	''' </summary>
	Function RemoveReports(ByVal ReportNames As String()) As Boolean
	Function SecureRemoveReports(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReportNames As String()) As String()
	Function GetReportNames() As String()
	Function SecureGetReportNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	''' <summary>
	''' SetReport_Parameter_Values takes ParameterTypes and Values as two arrays that the types do
	''' not require to match in length.
	''' </summary>
	Function SetReport_Parameter_Values(ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal ReportName As String) As Boolean
	Function SecureSetReport_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal ReportName As String) As String()
	Function SetReport_Parameter_Value(ByVal ParameterType As String, ByVal Value As Object, ByVal ReportName As String) As Boolean
	Function SecureSetReport_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal ReportName As String) As String()
	''' <summary>
	''' GetReport_ParameterType_Strings takes no arguments and has no Secure form.
	''' </summary>
	Function GetReport_ParameterType_Strings() As String()
	Function GetReport_Parameter_Value(ByVal ParameterType As String, ByVal ReportName As String) As Object
	Function SecureGetReport_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal ReportName As String) As Object()
	Function GetReport_Parameter_Values(ByVal ReportName As String) As Object()
	Function SecureGetReport_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReportName As String) As Object()
	''' <summary>
	''' GetReportList is the one report member keyed by an XMLFileName rather than a ReportName, and
	''' it has no Secure variant.
	''' </summary>
	Function GetReportList(ByVal XMLFileName As String) As String()
	'*** Import/Export CSV
	Function GetCSVReportStrings() As String()
	''' <summary>
	''' The report CSV export takes no filter, and its Secure form adds only the credential pair.
	''' </summary>
	Function SecureGetCSVReportStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	' Import/Export Choices
	Sub SaveReportConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' Report configuration save and load use plain Subs and Secure Functions returning String().
	''' </summary>
	Function SecureSaveReportConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadReportConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadReportConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImportReports(ByVal ReportStrings As String()) As String
	''' <summary>
	''' CSVImportReports returns one String and its Secure form a String(). CSVReportHeaderString
	''' takes no arguments.
	''' </summary>
	Function SecureCSVImportReports(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ReportStrings As String()) As String()
	Function CSVReportHeaderString() As String

	'*********************************************************************************************
	' Recipe Interface
	'*** Recipe ***
	Function AddRecipe(ByVal RecipeName As String) As Boolean
	''' <summary>
	''' The recipe block follows the same layout as reports, with RecipeName as the key.
	''' </summary>
	Function SecureAddRecipe(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal RecipeName As String) As String()
	Function RemoveRecipe(ByVal RecipeName As String) As Boolean
	Function SecureRemoveRecipe(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal RecipeName As String) As String()
	Function RemoveRecipes(ByVal RecipeNames As String()) As Boolean
	Function SecureRemoveRecipes(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal RecipeNames As String()) As String()
	Function GetRecipeNames() As String()
	Function SecureGetRecipeNames(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()

	''' <summary>
	''' SetRecipe_Parameter_Values takes ParameterTypes and Values as separate arrays, with
	''' RecipeName last.
	''' </summary>
	Function SetRecipe_Parameter_Values(ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal RecipeName As String) As Boolean
	Function SecureSetRecipe_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterTypes As String(), ByVal Values As Object(), ByVal RecipeName As String) As String()
	Function SetRecipe_Parameter_Value(ByVal ParameterType As String, ByVal Value As Object, ByVal RecipeName As String) As Boolean
	Function SecureSetRecipe_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal Value As Object, ByVal RecipeName As String) As String()
	''' <summary>
	''' GetRecipe_ParameterType_Strings takes no arguments and needs no credentials.
	''' </summary>
	Function GetRecipe_ParameterType_Strings() As String()
	Function GetRecipe_Parameter_Value(ByVal ParameterType As String, ByVal RecipeName As String) As Object
	Function SecureGetRecipe_Parameter_Value(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ParameterType As String, ByVal RecipeName As String) As Object()
	''' <summary>
	''' GetRecipe_Parameter_Values takes only the RecipeName and returns Object().
	''' </summary>
	Function GetRecipe_Parameter_Values(ByVal RecipeName As String) As Object()
	Function SecureGetRecipe_Parameter_Values(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal RecipeName As String) As Object()
	'*** Import/Export CSV
	Function GetCSVRecipeStrings() As String()
	Function SecureGetCSVRecipeStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	' Import/Export Choices
	Sub SaveRecipeConfiguration(ByVal ConfigurationFilePath As String)
	''' <summary>
	''' Recipe configuration save and load mirror the other categories: plain Subs and Secure
	''' Functions returning String().
	''' </summary>
	Function SecureSaveRecipeConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	Sub LoadRecipeConfiguration(ByVal ConfigurationFilePath As String)
	Function SecureLoadRecipeConfiguration(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ConfigurationFilePath As String) As String()
	'*** Import/Export CSV
	Function CSVImportRecipes(ByVal RecipeStrings As String()) As String
	''' <summary>
	''' CSVImportRecipes returns a single String and its Secure form a String().
	''' CSVRecipeHeaderString takes no arguments.
	''' </summary>
	Function SecureCSVImportRecipes(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal RecipeStrings As String()) As String()
	Function CSVRecipeHeaderString() As String

	'**************************************************************************
	' Options
	Sub SaveOptions()
	''' <summary>
	''' SaveOptions and LoadOptions take no path and no values, so where options are stored and
	''' which values are included is left to the implementer.
	''' </summary>
	Sub LoadOptions()
	''' <summary>
	''' Tag, database, alarm database, alarm notification, report and recipe each get three
	''' read-write options: a LoadDefault flag, a configuration file path and a last-used path.
	''' Security has no such trio here.
	''' </summary>
	Property LoadDefaultTagConfiguration() As Boolean
	Property TagConfigurationFilePath() As String
	Property LastUsedTagConfigurationFilePath() As String
	Property LoadDefaultDBConfiguration() As Boolean
	Property DBConfigurationFilePath() As String
	Property LastUsedDBConfigurationFilePath() As String
	Property LoadDefaultAlarmDBConfiguration() As Boolean
	Property AlarmDBConfigurationFilePath() As String
	Property LastUsedAlarmDBConfigurationFilePath() As String
	Property LoadDefaultAlarmNotificationConfiguration() As Boolean
	Property AlarmNotificationConfigurationFilePath() As String
	Property LastUsedAlarmNotificationConfigurationFilePath() As String
	Property LoadDefaultReportConfiguration() As Boolean
	Property ReportConfigurationFilePath() As String
	Property LastUsedReportConfigurationFilePath() As String
	Property LoadDefaultRecipeConfiguration() As Boolean
	Property RecipeConfigurationFilePath() As String
	Property LastUsedRecipeConfigurationFilePath() As String

	'*** Watchdog Options ***
	Property AutoRuntime() As Boolean
	''' <summary>
	''' AutoRuntime and TimeStampFromOPC are Booleans. StartRuntimeDelay and OPCServerWatchDogRate
	''' are Integers with no unit in the signature, so callers and implementer must agree on the
	''' unit.
	''' </summary>
	Property StartRuntimeDelay() As Integer
	Property OPCServerWatchDogRate() As Integer
	Property TimeStampFromOPC() As Boolean
	'**************************************************************************
	'*************************************************************************************************************************************************
	' Log To File Options
	Property LogErrors() As Boolean
	''' <summary>
	''' Each of error and transaction logging has a Boolean switch and a String path as separate
	''' properties. The types do not require a path to be set when the switch is True.
	''' </summary>
	Property LogErrorsPath() As String
	Property LogTransactions() As Boolean
	Property LogTransactionsPath() As String
	'*************************************************************************************************************************************************
	'Runtime Status Variables
	ReadOnly Property InRuntime() As Boolean
	''' <summary>
	''' InRuntime and Stopped are the only read-only properties in the interface. Callers cannot
	''' assign them and use StartRuntime and StopRuntime instead. They are two separate flags, and
	''' nothing in the types makes them exclusive.
	''' </summary>
	ReadOnly Property Stopped() As Boolean
	Sub StartRuntime()
	Sub StopRuntime()
	''' <summary>
	''' InitVariables takes no arguments and returns nothing.
	''' </summary>
	Sub InitVariables()
	''' <summary>
	''' Each of the three FullOPCItem helpers takes the same FullOPCItem string and returns one part
	''' of it by name. The plain forms return a String and the Secure forms a String().
	''' </summary>
	Function GetNodeNameFromFullOPCItem(ByVal FullOPCItem As String) As String
	Function SecureGetNodeNameFromFullOPCItem(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal FullOPCItem As String) As String()
	Function GetServerNameFromFullOPCItem(ByVal FullOPCItem As String) As String
	Function SecureGetServerNameFromFullOPCItem(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal FullOPCItem As String) As String()
	Function GetShortItemNameFromFullOPCItem(ByVal FullOPCItem As String) As String
	Function SecureGetShortItemNameFromFullOPCItem(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal FullOPCItem As String) As String()

	''' <summary>
	''' GetListOfNetworkNodes takes no arguments, and its Secure form adds only the credential pair.
	''' </summary>
	Function GetListOfNetworkNodes() As String()
	Function SecureGetListOfNetworkNodes(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String) As String()
	''' <summary>
	''' DisconnectFromServers takes an AppGUID, the same kind of argument the numbered server and
	''' browse members accept, and it returns nothing.
	''' </summary>
	Sub DisconnectFromServers(ByVal AppGUID As String)
	''' <summary>
	''' Each numbered GetListOfOPCServers form adds to the one before: NodeName alone, then AppGUID,
	''' then AppGUID and an Integer SpecVersion. Only form 3 has a Secure variant.
	''' </summary>
	Function GetListOfOPCServers(ByVal NodeName As String) As String()
	Function GetListOfOPCServers2(ByVal NodeName As String, ByVal AppGUID As String) As String()
	Function GetListOfOPCServers3(ByVal NodeName As String, ByVal AppGUID As String, ByVal SpecVersion As Integer) As String()
	Function SecureGetListOfOPCServers3(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NodeName As String, ByVal AppGUID As String, ByVal SpecVersion As Integer) As String()
	'*** Browse OPC Tree ***
	Function GetOPCBranches(ByVal NodeName As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	''' <summary>
	''' GetOPCBranches2, 3 and 4 have identical parameter lists, so their arguments cannot tell them
	''' apart. Only form 4 has a Secure variant, and ReferencePath is Optional in each form.
	''' </summary>
	Function GetOPCBranches2(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function GetOPCBranches3(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function GetOPCBranches4(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function SecureGetOPCBranches4(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	''' <summary>
	''' GetBrowseOPCItems2 and 3 share one parameter list, and form 1 lacks AppGUID. Only form 3 has
	''' a Secure variant.
	''' </summary>
	Function GetBrowseOPCItems(ByVal NodeName As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function GetBrowseOPCItems2(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function GetBrowseOPCItems3(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()
	Function SecureGetBrowseOPCItems3(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, Optional ByVal ReferencePath As String = "") As String()

	''' <summary>
	''' GetPropertyItems selects properties through a Boolean() and returns Object(). Unlike most
	''' pairs, its Secure form has the same Object() return type, so the two results cannot be told
	''' apart by type.
	''' </summary>
	Function GetPropertyItems(ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, ByVal FullItemPath As String, ByVal PropertiesToReturn() As Boolean) As Object()
	Function SecureGetPropertyItems(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NodeName As String, ByVal AppGUID As String, ByVal ServerName As String, ByVal FullItemPath As String, ByVal PropertiesToReturn() As Boolean) As Object()
	'*** Retrieve Trend Data ***
	Sub RefreshChartData(ByVal ChartInstanceGUID As String, ByVal UpdateRate As Double, ByVal TimeFrame As Double, ByVal Tags As String(), ByRef wrapper As BroadcastTrendDataWrapper)
	''' <summary>
	''' RefreshChartData passes the BroadcastTrendDataWrapper ByRef, so an implementer may assign a
	''' different wrapper that the caller sees after the call returns. The Sync forms drop the
	''' wrapper and return nothing.
	''' </summary>
	Sub SyncRefreshChartData(ByVal ChartInstanceGUID As String, ByVal UpdateRate As Double, ByVal TimeFrame As Double, ByVal Tags As String())
	''' <summary>
	''' SecureSyncRefreshChartData is a Sub, so this secure call gives no String() result, unlike
	''' most Secure members.
	''' </summary>
	Sub SecureSyncRefreshChartData(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ChartInstanceGUID As String, ByVal UpdateRate As Double, ByVal TimeFrame As Double, ByVal Tags As String())
	''' <summary>
	''' SyncGetChartData takes no Tags argument. The refresh members above are the ones that carry a
	''' Tags array for the same ChartInstanceGUID.
	''' </summary>
	Function SyncGetChartData(ByVal ChartInstanceGUID As String, ByVal UpdateRate As Double, ByVal TimeFrame As Double) As Object()
	'*** Logging ***
	Sub RefreshLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String, ByVal LoggingType As Integer, ByVal LoggingRate As Double, ByVal Tags As String(), ByRef wrapper As BroadcastLogDataWrapper)
	''' <summary>
	''' Log data is addressed by NetworkNode_OPCSystemsInstanceGUID together with LoggingGroup.
	''' LoggingType is an Integer, and SyncGetLogData takes only the GUID and the group.
	''' </summary>
	Sub SyncRefreshLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String, ByVal LoggingType As Integer, ByVal LoggingRate As Double, ByVal Tags As String())
	Sub SecureSyncRefreshLogData(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String, ByVal LoggingType As Integer, ByVal LoggingRate As Double, ByVal Tags As String())
	Function SyncGetLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String) As Object()
	'*** Alarm Logging ***
	Sub RefreshAlarmLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String, ByRef wrapper As BroadcastAlarmLogDataWrapper)
	''' <summary>
	''' The alarm log members take no Tags, only the GUID and LoggingGroup. RefreshAlarmLogData
	''' again hands its wrapper ByRef.
	''' </summary>
	Sub SyncRefreshAlarmLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String)
	''' <summary>
	''' SyncRefreshAlarmLogDataWithUser has exactly the same parameters as SyncRefreshAlarmLogData,
	''' so only their implementations tell them apart.
	''' </summary>
	Sub SyncRefreshAlarmLogDataWithUser(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String)
	Sub SecureSyncRefreshAlarmLogDataWithUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String)
	''' <summary>
	''' SyncGetAlarmLogData takes the same GUID and LoggingGroup as the refresh members and returns
	''' Object().
	''' </summary>
	Function SyncGetAlarmLogData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal LoggingGroup As String) As Object()
	'*** Client TagLogging ***
	Sub RefreshClientTagData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByRef wrapper As BroadcastClientDataWrapper)
	''' <summary>
	''' RefreshClientTagData and RefreshSpecificClientTagData share one signature, including the
	''' ByRef wrapper. Their Sync forms also match each other.
	''' </summary>
	Sub RefreshSpecificClientTagData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByRef wrapper As BroadcastClientDataWrapper)
	Sub SyncRefreshClientTagData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String())
	Sub SyncRefreshSpecificClientTagData(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String())
	Sub SecureSyncRefreshSpecificClientTagData(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String())
	''' <summary>
	''' The WatchDogRate variants add an Integer rate with no unit in the signature. Only the
	''' Specific variant adds RefreshingAllTags.
	''' </summary>
	Sub SyncRefreshClientTagDataWithWatchDogRate(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByVal WatchDogRate As Integer)
	Sub SecureSyncRefreshClientTagDataWithWatchDogRate(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByVal WatchDogRate As Integer)
	Sub SyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByVal WatchDogRate As Integer, ByVal RefreshingAllTags As Boolean)
	Sub SecureSyncRefreshSpecificClientTagDataWithWatchDogRate(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal NetworkNode_OPCSystemsInstanceGUID As String, ByVal Tags As String(), ByVal WatchDogRate As Integer, ByVal RefreshingAllTags As Boolean)
	''' <summary>
	''' SyncGetClientTagData takes only the GUID, so which tags it covers is not part of this call.
	''' </summary>
	Function SyncGetClientTagData(ByVal NetworkNode_OPCSystemsInstanceGUID As String) As Object()
	'*** Alarms ***
	Sub RefreshAlarmData(ByVal AlarmInstanceGUID As String, ByRef wrapper As BroadcastAlarmDataWrapper)
	''' <summary>
	''' SyncRefreshAlarmData and SyncRefreshAlarmDataWithUser take the same single
	''' AlarmInstanceGUID.
	''' </summary>
	Sub SyncRefreshAlarmData(ByVal AlarmInstanceGUID As String)
	Sub SyncRefreshAlarmDataWithUser(ByVal AlarmInstanceGUID As String)
	Sub SecureSyncRefreshAlarmDataWithUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmInstanceGUID As String)
	''' <summary>
	''' The filter takes AlarmGroups and AlarmTypes as String(), MinPriority and MaxPriority as
	''' Integers, and four Booleans. The types do not require MinPriority to be at most MaxPriority,
	''' and all four flags may be False.
	''' </summary>
	Sub SyncRefreshAlarmDataWithUserAndFilter(ByVal AlarmInstanceGUID As String, ByVal AlarmGroups As String(), ByVal MinPriority As Integer, ByVal MaxPriority As Integer, ByVal AlarmTypes As String(), ByVal IncludeActive As Boolean, ByVal IncludeActiveAcked As Boolean, ByVal IncludeNotActive As Boolean, ByVal IncludeNotActiveAcked As Boolean)
	Sub SecureSyncRefreshAlarmDataWithUserAndFilter(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmInstanceGUID As String, ByVal AlarmGroups As String(), ByVal MinPriority As Integer, ByVal MaxPriority As Integer, ByVal AlarmTypes As String(), ByVal IncludeActive As Boolean, ByVal IncludeActiveAcked As Boolean, ByVal IncludeNotActive As Boolean, ByVal IncludeNotActiveAcked As Boolean)

	''' <summary>
	''' SyncGetAlarmData takes the AlarmInstanceGUID used by the refresh members and returns
	''' Object().
	''' </summary>
	Function SyncGetAlarmData(ByVal AlarmInstanceGUID As String) As Object()
	'*** Write Data ***
	Sub WriteTagValues(ByVal Tags As String(), ByVal Values As Object())
	''' <summary>
	''' All eight write members are Subs, plain and Secure alike, so no write returns a result to
	''' the caller. Tags and Values are separate arrays whose lengths the types do not tie together.
	''' </summary>
	Sub SecureWriteTagValues(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Tags As String(), ByVal Values As Object())
	''' <summary>
	''' WithTimeStamps passes timestamps as DateTime(), with a third array beside Tags and Values.
	''' </summary>
	Sub WriteTagValuesWithTimeStamps(ByVal Tags As String(), ByVal Values As Object(), ByVal TimeStamps As DateTime())
	Sub SecureWriteTagValuesWithTimeStamps(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Tags As String(), ByVal Values As Object(), ByVal TimeStamps As DateTime())

	''' <summary>
	''' WithTimeStampValues passes timestamps as String(), so their text format is an agreement
	''' between caller and implementer that the types do not show.
	''' </summary>
	Sub WriteTagValuesWithTimeStampValues(ByVal Tags As String(), ByVal Values As Object(), ByVal TimeStampValues As String())
	Sub SecureWriteTagValuesWithTimeStampValues(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal Tags As String(), ByVal Values As Object(), ByVal TimeStampValues As String())

	''' <summary>
	''' WithEventData takes one OperatorName and eight arrays, among them Boolean()
	''' IncludeTimeStamps and IncludeEventData flags and Integer() EventPriorities. The signature
	''' does not require the arrays to share a length.
	''' </summary>
	Sub WriteTagValuesWithEventData(ByVal OperatorName As String, ByVal Tags As String(), ByVal Values As Object(), ByVal IncludeTimeStamps As Boolean(), ByVal TimeStampValues As String(), ByVal IncludeEventData As Boolean(), ByVal EventDescriptions As String(), ByVal EventPriorities As Integer(), ByVal EventGroups As String())
	Sub SecureWriteTagValuesWithEventData(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal OperatorName As String, ByVal Tags As String(), ByVal Values As Object(), ByVal IncludeTimeStamps As Boolean(), ByVal TimeStampValues As String(), ByVal IncludeEventData As Boolean(), ByVal EventDescriptions As String(), ByVal EventPriorities As Integer(), ByVal EventGroups As String())

	'*** Remove Trend Broadcasts by SenderNodename ***
	Sub RemoveTrendBroadcasts(ByVal NetworkNode_GUIDToRemove As String, ByVal ChartInstanceGUIDToRemove As String, ByVal RefreshConnections As Boolean)
	''' <summary>
	''' Trend and alarm broadcast removal take a network node GUID and an instance GUID, while the
	''' log, alarm log and client tag forms take one GUIDToRemove. Each takes RefreshConnections,
	''' and none has a Secure variant.
	''' </summary>
	Sub RemoveLogBroadcasts(ByVal GUIDToRemove As String, ByVal RefreshConnections As Boolean)
	Sub RemoveAlarmLogBroadcasts(ByVal GUIDToRemove As String, ByVal RefreshConnections As Boolean)
	Sub RemoveClientTagBroadcasts(ByVal GUIDToRemove As String, ByVal RefreshConnections As Boolean)
	Sub RemoveAlarmBroadcasts(ByVal NetworkNode_GUIDToRemove As String, ByVal AlarmInstanceGUIDToRemove As String, ByVal RefreshConnections As Boolean)

	'*** Historical ***
	Sub HistoryChartData(ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As DateTime, ByVal EndDateTime As DateTime, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer, ByRef SendTrendDataWrapper As BroadcastTrendDataWrapper)
	''' <summary>
	''' The DateTime history chart forms have no Secure variant, while the WithStrings forms take
	''' the dates as String. HistoryTags, FullTagPaths and StatProcessing are separate arrays, and
	''' HistoryMatchingIndex is one Integer.
	''' </summary>
	Sub SyncHistoryChartData(ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As DateTime, ByVal EndDateTime As DateTime, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer)
	Sub HistoryChartDataWithStrings(ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer, ByRef SendTrendDataWrapper As BroadcastTrendDataWrapper)
	Sub SyncHistoryChartDataWithStrings(ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer)
	Sub SecureSyncHistoryChartDataWithStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer)
	''' <summary>
	''' SyncHistoryChartDataReturnAllData has the same parameter list as
	''' SyncHistoryChartDataWithStrings, so only the name separates them.
	''' </summary>
	Sub SyncHistoryChartDataReturnAllData(ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer)
	Sub SecureSyncHistoryChartDataReturnAllData(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal ChartInstanceGUID As String, ByVal HistoryTags As String(), ByVal FullTagPaths As String(), ByVal StatProcessing As Integer(), ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal TimeFrame As Double, ByVal SampleRate As Double, ByVal HistoryMatchingIndex As Integer)
	''' <summary>
	''' GetHistorySampleRate returns a Double from HistoryTags and TimeFrame alone, without a start
	''' or end date.
	''' </summary>
	Function GetHistorySampleRate(ByVal HistoryTags As String(), ByVal TimeFrame As Double) As Double

	''' <summary>
	''' HistoryAlarmData hands its BroadcastAlarmDataWrapper ByRef, like the chart history form, and
	''' takes DateTime bounds.
	''' </summary>
	Sub HistoryAlarmData(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As DateTime, ByVal EndDateTime As DateTime, ByVal HistoryMatchingIndex As Integer, ByRef SendAlarmDataWrapper As BroadcastAlarmDataWrapper)
	Sub SyncHistoryAlarmData(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As DateTime, ByVal EndDateTime As DateTime, ByVal HistoryMatchingIndex As Integer)
	Sub HistoryAlarmDataWithStrings(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer, ByRef SendAlarmDataWrapper As BroadcastAlarmDataWrapper)
	Sub SyncHistoryAlarmDataWithStrings(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer)
	Sub SecureSyncHistoryAlarmDataWithStrings(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer)
	''' <summary>
	''' The WithStringsAndUser forms have the same parameters as the WithStrings forms.
	''' </summary>
	Sub SyncHistoryAlarmDataWithStringsAndUser(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer)
	Sub SecureSyncHistoryAlarmDataWithStringsAndUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer)
	''' <summary>
	''' The history alarm filter adds the same group, priority, type and state arguments as the live
	''' alarm filter, after HistoryMatchingIndex.
	''' </summary>
	Sub SyncHistoryAlarmDataWithStringsAndUserAndFilter(ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer, ByVal AlarmGroups As String(), ByVal MinPriority As Integer, ByVal MaxPriority As Integer, ByVal AlarmTypes As String(), ByVal IncludeActive As Boolean, ByVal IncludeActiveAcked As Boolean, ByVal IncludeNotActive As Boolean, ByVal IncludeNotActiveAcked As Boolean)
	Sub SecureSyncHistoryAlarmDataWithStringsAndUserAndFilter(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmInstanceGUID As String, ByVal StartDateTime As String, ByVal EndDateTime As String, ByVal HistoryMatchingIndex As Integer, ByVal AlarmGroups As String(), ByVal MinPriority As Integer, ByVal MaxPriority As Integer, ByVal AlarmTypes As String(), ByVal IncludeActive As Boolean, ByVal IncludeActiveAcked As Boolean, ByVal IncludeNotActive As Boolean, ByVal IncludeNotActiveAcked As Boolean)

	''' <summary>
	''' AckAlarms and AckAlarmsWithUser are Subs, while their Secure forms return String(), so only
	''' the secure calls give a result to check.
	''' </summary>
	Sub AckAlarms(ByVal AlarmIDs As String())
	Function SecureAckAlarms(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmIDs As String()) As String()
	''' <summary>
	''' AckAlarmsWithUser takes User apart from SecUserName in its secure form, so the two names are
	''' distinct arguments.
	''' </summary>
	Sub AckAlarmsWithUser(ByVal AlarmIDs As String(), ByVal User As String)
	Function SecureAckAlarmsWithUser(ByVal SecUserName As String, ByVal SecPasswordEncrypted As String, ByVal AlarmIDs As String(), ByVal User As String) As String()
End Interface
