/*
 * Holds shared string constants and lookup tables for registering add-ins with host applications:
 * GUID strings, registry key templates, event class names, strong assembly names per host version,
 * and parallel per-application tables. Everything is a const or a static readonly array, so there
 * is no state to set up and no call order. Callers read values directly or fill the key templates
 * with string.Format. Several groups of arrays share an index layout, so one index selects related
 * entries across them.
 */
namespace ObroVik.Projects.Common {

    /// <summary>
    /// ComVisible(false) hides this type from COM clients even when the assembly is exposed to COM.
    /// Being internal, it is reachable only from code in this assembly.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    internal class OBDELIXConstants
    {
        // registry path to installed software
        public const string obdelixInstRegKey = @"SOFTWARE\ObroVik\InstalledProducts\";
        /// <summary>
        /// These identifiers are bare GUID strings without braces, unlike the braced strings from
        /// ExcelID onward. A text comparison against a braced form finds no match unless the caller
        /// adds or strips the braces. new Guid(...) accepts both forms.
        /// </summary>
        public const string RTDUpdateEventID = "A43788C1-D91B-11D3-8F39-00C04F3651B8";
        public const string RtdServerID = "EC0E6191-DB51-11D3-8F3E-00C04F3651B8";
        public const string OBDELIXLibraryID = "00000000-0000-0000-0000-000000000000";
        public const string CreateITypeLibID = "00020406-0000-0000-C000-000000000046";
        public const string AssemblyCacheID = "E707DCDE-D1CD-11D2-BAB9-00C04F8ECEAE";
        public const string AssemblyNameID = "CD193BC0-B4BC-11d2-9833-00C04FC31D2E";
        public const string InstallReferenceItemID = "582DAC66-E678-449F-ABA6-6FAAEC8A9394";
        public const string InstallReferenceEnumID = "56B1A988-7C0C-4AA2-8639-C3EB5A90226F";
        // Global COM constants
        public const string ExcelID = "{00020813-0000-0000-C000-000000000046}";
        public const string WordID = "{00020905-0000-0000-C000-000000000046}";
        public const string OutlookID = "{00062FFF-0000-0000-C000-000000000046}";
        public const string PowerPointID = "{91493440-5A91-11CF-8700-00AA0060263B}";
        public const string AccessID = "{4AFFC9A0-5F99-101B-AF4E-00AA003F0F07}";
        public const string ProjectID = "{A7107640-94DF-1068-855E-00DD01075445}";
        public const string FrontPageID = "{3824BCD5-7042-11CE-8E17-0020AF9F9648}";
        public const string MapPointID = "{15A40120-24D2-4FDB-8155-5F65FCE7017F}";
        public const string VisioID = "{00021A98-0000-0000-C000-000000000046}";
        public const string PublisherID = "{0002123C-0000-0000-C000-000000000046}";
        public const string OfficeID = "{2DF8D04C-5BFA-101B-BDE5-00AA0044DE52}";
        public const string VBEID = "{0002E157-0000-0000-C000-000000000046}";
        public const string InfoPathID = "{FD34A360-115F-43CA-8D6F-BBD45FD6F828}";
        public const string InfoPath64ID = "{FD34A370-115F-43CA-8D6F-BBD45FD6F828}";
        public const string DAOID = "{00025E01-0000-0000-C000-000000000046}";
        public const string ADODBID = "{EF53050B-882E-4776-B643-EDA472E8E3F2}";
        public const string IEID = "{EAB22AC0-30C1-11CF-A7EB-0000C05BAE0B}";
        /// <summary>
        /// The hex letters are upper case, so an ordinal string comparison against a lower-case
        /// GUID fails. A case-insensitive comparison or a Guid comparison succeeds.
        /// </summary>
        public const string CSharpProjectKind = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}";
        public const string VBProjectKind = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}";
        public const string VCProjectKind = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}";
        public const string JSharpProjectKind = "{E6FDF86B-F3D1-11D4-8576-0002A516ECE8}";
        public const string ChromeProjectKind = "{656346D9-4656-40DA-A068-22D5425D4639}";
        public const string DeploymentProjectKind = "{54435603-DBB4-11D2-8724-00A0C9A8B90C}";

        // common Excel & Word language-independent constants
        // COM add-in
        public const string obdelixAddInRegKey =
            @"Software\Microsoft\Office\{0}\AddIns\{1}";
        // Document inspector
        public const string obdelixDocInspectorRegKey =
            @"Software\Microsoft\Office\12.0\{0}\Document Inspectors\{1}";
        //MapPoint and Visio COM add-in
        public const string obdelixMapPointAndVisioRegKey =
            @"Software\Microsoft\{0}\AddIns\{1}";
        // Excel
        public const string obdelixExcelAutomationAddInRegKey =
            @"Software\Microsoft\Office\{0}.0\Excel\Options";
        /// <summary>
        /// This template, the Excel Options key above and the Word Options key below all append
        /// ".0" after {0}, so the caller passes only the major version. 12 gives
        /// Software\Microsoft\Office\12.0\Excel\Add-in Manager, while "12.0" would give
        /// ...\12.0.0\....
        /// </summary>
        public const string obdelixExcelAddInManagerRegKey =
            @"Software\Microsoft\Office\{0}.0\Excel\Add-in Manager";
        // Word
        public const string obdelixWordAutomationAddInRegKey =
            @"Software\Microsoft\Office\{0}.0\Word\Options";

        // common Excel & Word language-dependent constants
        public const string obdelixOutlookApplicationEventsClassName = "Microsoft Outlook Events";
        /// <summary>
        /// There is one name per host, in an order of their own. They are separate constants and
        /// are not index-aligned with the obdelixOfficeApp arrays below.
        /// </summary>
        public const string obdelixWordApplicationEventsClassName = "Microsoft Word Events";
        public const string obdelixExcelApplicationEventsClassName = "Microsoft Excel Events";
        public const string obdelixProjectApplicationEventsClassName = "Microsoft Project Events";
        public const string obdelixPowerPointApplicationEventsClassName = "Microsoft PowerPoint Events";
        public const string obdelixVisioApplicationEventsClassName = "Microsoft Visio Events";
        public const string obdelixMapPointApplicationEventsClassName = "Microsoft MapPoint Events";
        public const string obdelixPublisherApplicationEventsClassName = "Microsoft Publisher Events";
        public const string obdelixFrontPageApplicationEventsClassName = "Microsoft FrontPage Events";
        public const string obdelixAccessApplicationEventsClassName = "Microsoft Access Events";
        public const string obdelixInfoPathApplicationEventsClassName = "Microsoft InfoPath Events";

        public const string obdelixProductName = "";
        public const string obdelixProductRegKey = "";
        public const string obdelixProductInstRegKey = "";

        /// <summary>
        /// Every *_PIANames array has exactly four slots, and the slot position picks the host
        /// version. Outside DAO and ADODB, a filled slot 0 holds a 7.0 or 10.0 identity, slot 1 an
        /// 11.0, slot 2 a 12.0 and slot 3 a 14.0 one. An empty string marks a version with no
        /// assembly.
        /// </summary>
        public static readonly string [] Office_PIANames =
           {"Office, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a",
            "Office, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Office, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Office, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        /// <summary>
        /// The public key token is lower case in slot 1 and upper case in slots 2 and 3. An ordinal
        /// text match against an assembly's FullName can therefore miss, whereas parsing into
        /// AssemblyName turns the token into bytes, where case no longer matters.
        /// </summary>
        public static readonly string[] Excel_PIANames =
           {"Microsoft.Office.Interop.Excel, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Excel, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Excel, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Excel, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string [] Word_PIANames =
           {"Microsoft.Office.Interop.Word, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Word, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Word, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Word, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C" };
        public static readonly string [] Outlook_PIANames =
           {"Microsoft.Office.Interop.Outlook, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Outlook, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Outlook, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Outlook, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C" };
        public static readonly string [] PowerPoint_PIANames =
           {"Microsoft.Office.Interop.PowerPoint, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.PowerPoint, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.PowerPoint, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.PowerPoint, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string [] Access_PIANames =
           {"Microsoft.Office.Interop.Access, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Access, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Access, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Access, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string [] Project_PIANames =
           {"Microsoft.Office.Interop.MSProject, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.MSProject, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.MSProject, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.MSProject, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        /// <summary>
        /// Only slots 0 and 1 are filled for FrontPage and FrontPageEditor. A lookup for slot 2 or
        /// 3 returns "", which must be treated as no assembly, since Assembly.Load rejects an empty
        /// name.
        /// </summary>
        public static readonly string[] FrontPage_PIANames =
           {"Microsoft.Office.Interop.FrontPage, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.FrontPage, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "", ""};
        public static readonly string [] FrontPageEditor_PIANames =
           {"Microsoft.Office.Interop.FrontPageEditor, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.FrontPageEditor, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "", ""};
        public static readonly string [] Visio_PIANames =
           {"Microsoft.Office.Interop.Visio, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Visio, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Visio, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Visio, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string [] Publisher_PIANames =
           {"Microsoft.Office.Interop.Publisher, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Publisher, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Office.Interop.Publisher, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Office.Interop.Publisher, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string [] Vbe_PIANames = 
           {"Microsoft.Vbe.Interop, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Vbe.Interop, Version=11.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c",
            "Microsoft.Vbe.Interop, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
            "Microsoft.Vbe.Interop, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        /// <summary>
        /// InfoPath is the reverse case: slots 0 and 1 are empty, and InfoPathXml below fills slot
        /// 2 only.
        /// </summary>
        public static readonly string[] InfoPath_PIANames =
           {"", "", "Microsoft.Office.Interop.InfoPath, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C",
               "Microsoft.Office.Interop.InfoPath, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C"};
        public static readonly string[] InfoPathXml_PIANames =
           {"", "", "Microsoft.Office.Interop.InfoPath.Xml, Version=12.0.0.0, Culture=neutral, PublicKeyToken=71E9BCE111E9429C", ""};
        /// <summary>
        /// DAO repeats one 10.0.4504 identity in slots 0 to 2 and switches to a differently named
        /// assembly only in slot 3. ADODB below uses one 7.0.3300 identity in all four slots, so
        /// several versions map to the same name.
        /// </summary>
        public static readonly string [] DAO_PIANames =
           {"dao, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "dao, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "dao, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "Microsoft.Office.Interop.Access.Dao, Version=14.0.0.0, Culture=neutral, PublicKeyToken=71e9bce111e9429c"};
        public static readonly string [] ADODB_PIANames =
           {"ADODB, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a",
            "ADODB, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a",
            "ADODB, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a",
            "ADODB, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" };
        /// <summary>
        /// OWC and MSCOMCtl fill slot 0 only.
        /// </summary>
        public static readonly string[] OWC_PIANames =
           {"Microsoft.Office.Interop.Owc, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "", "", ""};
        public static readonly string [] MSCOMCtl_PIANames =
           {"mscomctl, Version=10.0.4504.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35",
            "", "", "" };
        
        /// <summary>
        /// There are three mode names at indexes 0 to 2, all upper case, so text compared against
        /// them needs the same case or a case-insensitive comparison.
        /// </summary>
        public static readonly string[] obdelixStartModeNames =
           { "FIRSTSTART", "NORMAL", "UNINSTALL" };

        /// <summary>
        /// This array, obdelixOfficeAppKeys, obdelixOfficeProgIDs and obdelixOfficeIIDs each hold
        /// 12 entries, and one index means one host, with index 0 as a "(None)" placeholder. For
        /// example, index 6 gives "Microsoft Project", "MS Project" and "MSProject.Application". A
        /// new host must be added at the same position in all four.
        /// </summary>
        public static readonly string[] obdelixOfficeAppNames =
           { "(None)", "Excel", "Word", "Outlook", "PowerPoint", "Access", "Microsoft Project",
            "FrontPage", "Microsoft MapPoint", "Visio", "Microsoft Publisher", "Microsoft Office InfoPath" };
        
        /// <summary>
        /// The keys differ from the display names at indexes 6, 8, 10 and 11, for example "MS
        /// Project" against "Microsoft Project", so picking the wrong array yields a different
        /// string.
        /// </summary>
        public static readonly string[] obdelixOfficeAppKeys =
           { "(None)", "Excel", "Word", "Outlook", "PowerPoint", "Access", "MS Project", "FrontPage",
            "MapPoint", "Visio", "Publisher", "InfoPath" };

        /// <summary>
        /// Most entries follow Name.Application, but index 9 is Visio.InvisibleApp and index 6 is
        /// MSProject.Application, so a ProgID cannot be rebuilt from the key name.
        /// </summary>
        public static readonly string[] obdelixOfficeProgIDs =
           { "(None)", "Excel.Application", "Word.Application", "Outlook.Application", "PowerPoint.Application",
            "Access.Application", "MSProject.Application", "FrontPage.Application", "MapPoint.Application",
            "Visio.InvisibleApp", "Publisher.Application", "InfoPath.Application" };

        /// <summary>
        /// Index 0 is the text "(None)" rather than a GUID, so parsing with new Guid(...) must skip
        /// it or it throws FormatException. Indexes 1 to 11 are braced GUID strings.
        /// </summary>
        public static readonly string[] obdelixOfficeIIDs =
           { "(None)",
                 "{000208D5-0000-0000-C000-000000000046}",
                 "{00020970-0000-0000-C000-000000000046}",
                 "{00063001-0000-0000-C000-000000000046}",
                 "{91493442-5A91-11CF-8700-00AA0060263B}",
                 "{68CCE6C0-6129-101B-AF4E-00AA003F0F07}",
                 "{00020AFF-0000-0000-C000-000000000046}",
                 "{04DF1014-7007-11D1-83BC-006097ABE675}",
                 "{D6D389CE-1781-47A0-8984-4349687F65D6}",
                 "{000D0700-0000-0000-C000-000000000046}",
                 "{0002123E-0000-0000-C000-000000000046}",
                 "{096CD72E-0786-11D1-95FA-0080C78EE3BB}"
           };

       
    }
}
