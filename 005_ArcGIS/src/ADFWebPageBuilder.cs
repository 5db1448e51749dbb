using System;
using System.IO;
using System.Xml;
using System.Xml.Xsl;

using ESRI.ArcGIS.ADF.ApplicationBuilder;
using System.Web.UI;

public abstract class ADFWebPageBuilder
{
    private const string webpageTitlePattern = @"(?<=<title>).*?(?=</title>)";
    private static object webConfigLockObject = new object();
    private static object metaDataFileLock = new object();

    public static ADFWebPage GetADFWebApplicationPageFromPhysicalPath(string webSitephysicalPath, 
        out string aspxFileName, out string esriTagPrefix, out string esriNamespace)
    {
        // ensure web.config file is present within the website, and combine to give the web.config path...
        string webConfigFilePath = 
            CombineAndValidateWebSiteAndFileName(webSitephysicalPath, "web.config");


        // the metadata file stores the search info about Tag Prefixes , Esri Namespace etc
        string adfControlsXmlFile = string.Format(@"{0}\{1}", webSitephysicalPath, @"App_Data\ADFWebControls.xml");

        GetOptionsFromMetaDataFile(adfControlsXmlFile, out esriTagPrefix,
            out esriNamespace, out aspxFileName);

        // find all the tag prefixes registered in the web.config..
        TagPrefixCollection webConfigTagPrefixes = GetWebConfigTagPrefixes(webConfigFilePath);

        // find all the tag prefixes registered in the aspx..
        string aspxFilePath = string.Format(@"{0}\{1}", webSitephysicalPath, aspxFileName);
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(aspxFilePath);
        TagPrefixCollection allTagPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);

        allTagPrefixes.IncorporateAdditionalTagPrefixes(webConfigTagPrefixes);

        TagPrefixCollection addnlTags = null;
        EnsureADFControlsMetadataFile(webSitephysicalPath, adfControlsXmlFile, aspxFilePath, 
            esriTagPrefix, esriNamespace, allTagPrefixes, out addnlTags, aspxFileName);

        allTagPrefixes.IncorporateAdditionalTagPrefixes(addnlTags);
        return BuildADFWebPageFromXmlDocument(adfControlsXmlFile, esriTagPrefix, esriNamespace, allTagPrefixes);
    }

    public static bool MergeADFWebPageToPhysicalPath(ADFWebPage webPage, string webSitephysicalPath)
    {
        // ensure web.config file is present within the website, and combine to give the web.config path...
        string webConfigFilePath = 
            CombineAndValidateWebSiteAndFileName(webSitephysicalPath, "web.config");


        // the metadata file stores the search info about Tag Prefixes , Esri Namespace etc
        string adfControlsXmlFile = string.Format(@"{0}\{1}", webSitephysicalPath, @"App_Data\ADFWebControls.xml");

        string esriTagPrefix;
        string esriNamespace;
        string aspxFileName;
        GetOptionsFromMetaDataFile(adfControlsXmlFile, out esriTagPrefix,
            out esriNamespace, out aspxFileName);

        // find all the tag prefixes registered in the web.config..
        TagPrefixCollection webConfigTagPrefixes = GetWebConfigTagPrefixes(webConfigFilePath);

        // find all the tag prefixes registered in the aspx..
        string aspxFilePath = string.Format(@"{0}\{1}", webSitephysicalPath, aspxFileName);
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(aspxFilePath);
        TagPrefixCollection allTagPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);

        allTagPrefixes.IncorporateAdditionalTagPrefixes(webConfigTagPrefixes);

        TagPrefixCollection incorporatedTags = null;
        XmlDocument mergedDoc = ADFWebPageMerger.SerializeADFPageControlsToXmlDocument(webPage, 
            esriTagPrefix, esriNamespace, allTagPrefixes, out incorporatedTags, aspxFileName);

        // save the merged document to disk...
        mergedDoc.Save(adfControlsXmlFile);

        // if our serialization of controls revealed some new tag prefixes that the aspx was not aware about
        // then we should start adding those tags to the aspx... this is not absolutely necessary,
        // but it is for good documentation practice and also to ensure that the control template gallery
        // references the aspx file to detect the correct tag prefixes...
        TagPrefixCollection newTagPrefixes = 
            MergeXmlDocumentToAspxFile(adfControlsXmlFile, aspxFilePath, esriTagPrefix, 
            esriNamespace, allTagPrefixes, aspxFileName);

        if (newTagPrefixes != null)
        {
            foreach (TagPrefix tag in newTagPrefixes.GetTagPrefixCollection())
            {
                WebConfigTagPrefixesHelper.AddTagPrefixToWebConfig(webConfigFilePath, tag);
            }
        }

        return true;
    }

    public static string GetBrowserWindowTitle(string websitePhysicalPath, string aspxFileName)
    {
        // get aspx file contents::
        string aspxFilePath = CombineAndValidateWebSiteAndFileName(websitePhysicalPath, aspxFileName);
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(aspxFilePath);

        // use regex to get html title text::
        return RegexUtility.FindFirstSubstring(aspxFileContents, webpageTitlePattern).Value;
    }

    public static void SetBrowserWindowTitle(string websitePhysicalPath, string aspxFileName, string titleText)
    {
        // get aspx file contents::
        string aspxFilePath = CombineAndValidateWebSiteAndFileName(websitePhysicalPath, aspxFileName);
        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(aspxFilePath);

        // use regex to set html title text::
        string titleTextToSet = string.IsNullOrEmpty(titleText) ? string.Empty : titleText;
        aspxFileContents = RegexUtility.Replace(aspxFileContents, webpageTitlePattern, titleTextToSet);

        // save new contents to aspx file::
        AspxXmlHelper.SaveAspxFileContents(aspxFilePath, aspxFileContents);
    }

    // hash the aspx file
    public static void HashAspxFile(string webSitePhysicalPath, string aspxFileName)
    {
        IWebSiteValidator validator = ApplicationBuilderFactory.GetWebSiteValidator();
        string aspxFilePath = string.Format(@"{0}\{1}", webSitePhysicalPath, aspxFileName);

        validator.HashWebPage(aspxFilePath, string.Empty, webSitePhysicalPath);
    }


    private static void EnsureADFControlsMetadataFile(string webSitePhysicalPath, 
        string adfControlsXmlFile, string aspxFilePath, string esriTagPrefix, 
        string esriNamespace, TagPrefixCollection allTagPrefixes, out TagPrefixCollection addnlTags, 
        string aspxFileName)
    {
        IWebSiteValidator webSiteValidator = 
            ApplicationBuilderFactory.GetWebSiteValidator();

        addnlTags = null;

        // 1. determine if the metadata file exists on disk
        // 2. determine if we have lost connection to the aspx file
        // 3. also create a new XML if none exists already
        bool adfXmlFileOnDiskExists = File.Exists(adfControlsXmlFile);
        if (!adfXmlFileOnDiskExists)
        {
            // hash the web page upon loading the website for the first time...
            webSiteValidator.HashWebPage(aspxFilePath, string.Empty, webSitePhysicalPath);
        }

        // if we are not able to prove beyond a shadow of doubt that the site has NOT 
        // been modified, we will re-create the metadata file on disk...
        if (!adfXmlFileOnDiskExists ||
            webSiteValidator.HasSiteBeenModifiedExternally(aspxFilePath, string.Empty, webSitePhysicalPath))
        {
            // find all the controls registered in the aspx and store them in the metadata file...
            XmlDocument adfControlsXmlDocument =
                GetADFControlsXmlDocument(aspxFilePath, esriTagPrefix, esriNamespace, allTagPrefixes, out addnlTags, 
                aspxFileName);

            string appDataDirPath = string.Format(@"{0}\App_Data", webSitePhysicalPath);
            if (!Directory.Exists(appDataDirPath))
            {
                Directory.CreateDirectory(appDataDirPath);
            }

            // finally save the metadata file to disk...
            adfControlsXmlDocument.Save(adfControlsXmlFile);
        }
    }

    private static void PrettyPrintAndSaveXmlDocument(XmlDocument xDoc, string xmlFilePath)
    {
        string prettyPrintStylesheet =
                    @"<?xml version=""1.0"" encoding=""UTF-8""?>
                        <xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">
                            <xsl:output method=""xml"" indent=""yes"" /> 
                            <xsl:template match=""*"">
                               <xsl:copy>
                                  <xsl:copy-of select=""@*"" />
                                  <xsl:apply-templates />
                               </xsl:copy>
                            </xsl:template>
                            <xsl:template match=""comment()|processing-instruction()"">
                               <xsl:copy />
                            </xsl:template>
                        </xsl:stylesheet>";

        StringReader xslTransformInput = new StringReader(prettyPrintStylesheet);
        XslCompiledTransform xform = new XslCompiledTransform();
        XmlTextReader reader = new XmlTextReader(xslTransformInput);
        xform.Load(reader, null, null);

        StringReader xmlDocInput = new StringReader(xDoc.OuterXml);
        XmlReader reader2 = XmlReader.Create(xmlDocInput);
        FileStream fs = new FileStream(xmlFilePath, FileMode.OpenOrCreate);
        StreamWriter writer = new StreamWriter(fs);
        xform.Transform(reader2, new XsltArgumentList(), writer);
        writer.Close();
        fs.Close();
    }

    private static ADFWebPage BuildADFWebPageFromXmlDocument(string xDocFilePath, string esriTagPrefix,
        string esriNamespace, TagPrefixCollection allTagPrefixes)
    {
        // open up the ADF Controls metadata in a local xmldocument
        XmlDocument xDoc = new XmlDocument();
        xDoc.XmlResolver = null;
        xDoc.PreserveWhitespace = true;
        xDoc.Load(xDocFilePath);
     
        return ADFWebPageParser.GetADFWebPageFromXmlDocument(xDoc, esriTagPrefix, allTagPrefixes);
    }

    private static TagPrefixCollection MergeXmlDocumentToAspxFile(string xmlDocFilePath, string aspxFilePath, 
        string esriTagPrefix, string esriNamespace, TagPrefixCollection allTagPrefixes, string aspxFileName)
    {
        ADFWebPage webPage = 
            BuildADFWebPageFromXmlDocument(xmlDocFilePath , esriTagPrefix, esriNamespace, allTagPrefixes);


        TagPrefixCollection addtnlTagPrefixes = null;
        XmlDocument mergedDoc =

            ADFWebPageMerger.MergeWebPageToADFWebPageXmlDocument(aspxFilePath , esriTagPrefix, webPage,
            allTagPrefixes, out  addtnlTagPrefixes, aspxFileName);

        allTagPrefixes.IncorporateAdditionalTagPrefixes(addtnlTagPrefixes);

        AspxXmlHelper.MergeXmlToAspxFile(aspxFilePath , mergedDoc.OuterXml);

        return addtnlTagPrefixes;
    }

    private static XmlDocument GetADFControlsXmlDocument(string aspxFilePath, string esriTagPrefix,
        string esriNamespace, TagPrefixCollection webConfigTagPrefixes, out TagPrefixCollection addtnlTagPrefixes, 
        string aspxFileName)
    {
        ADFWebPage webPage = ADFWebPageParser.BuildSiteModelFromAspxFile(aspxFilePath, 
            esriTagPrefix, webConfigTagPrefixes);


        string aspxFileContents = AspxXmlHelper.GetAspxFileContents(aspxFilePath);
        TagPrefixCollection aspxTagPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);
        aspxTagPrefixes.IncorporateAdditionalTagPrefixes(webConfigTagPrefixes);

        return ADFWebPageMerger.SerializeADFPageControlsToXmlDocument(webPage, esriTagPrefix, 
            esriNamespace, aspxTagPrefixes, out addtnlTagPrefixes, aspxFileName);
    }

    public static TagPrefixCollection GetWebConfigTagPrefixes(string webConfigFilePath)
    {
        if (!File.Exists(webConfigFilePath))
        {
            throw new FileNotFoundException("Unable to locate web.config file + " + 
                webConfigFilePath);
        }
        
        TagPrefixCollection tags = new TagPrefixCollection();

        string webControlsAssemblyName = typeof(System.Web.UI.WebControls.TextBox).Assembly.FullName;
        // add the default tagprefix to the collection first..
        tags.AddTagPrefix(new TagPrefix("asp", "System.Web.UI.WebControls", webControlsAssemblyName));

        lock (webConfigLockObject)
        {
            // get all tagprefixes::
            XmlDocument webConfigDoc = new XmlDocument();
            webConfigDoc.XmlResolver = null;
            webConfigDoc.Load(webConfigFilePath);

            XmlNodeList nodeList = webConfigDoc.SelectNodes("/configuration/system.web/pages/controls/add");
            foreach (XmlNode node in nodeList)
            {
                string tagPrefix = string.Empty;
                string tagNamespace = string.Empty;
                string tagAssembly = string.Empty;

                XmlAttribute attribute = node.Attributes["tagPrefix"];
                if (attribute != null) tagPrefix = attribute.Value;

                attribute = node.Attributes["namespace"];
                if (attribute != null) tagNamespace = attribute.Value;

                attribute = node.Attributes["assembly"];
                if (attribute != null) tagAssembly = attribute.Value;

                if (!string.IsNullOrEmpty(tagPrefix))
                {
                    TagPrefix tp = new TagPrefix(tagPrefix, tagNamespace, tagAssembly);
                    tags.AddTagPrefix(tp);
                }
            }
        }
        return tags;
    }

    private static void GetOptionsFromMetaDataFile(string xmlFilePath, out string esriTagPrefix, 
        out string esriNamespace, out string aspxFileName)
    {
        esriTagPrefix = "esri";
        esriNamespace = "ESRI.ArcGIS.ADF.Web.UI.WebControls";
        aspxFileName = "default.aspx";

        XmlDocument doc = new XmlDocument();
        doc.XmlResolver = null;
        if (File.Exists(xmlFilePath))
        {
            lock (metaDataFileLock)
            {
                doc.Load(xmlFilePath);
                XmlElement rootElement = doc.DocumentElement;
                if (rootElement != null)
                {
                    XmlNode attribute = rootElement.Attributes.GetNamedItem("name");
                    if (attribute != null && !string.IsNullOrEmpty(attribute.Value)) aspxFileName = attribute.Value;

                    attribute = rootElement.Attributes.GetNamedItem("tagPrefix");
                    if (attribute != null && !string.IsNullOrEmpty(attribute.Value)) esriTagPrefix = attribute.Value;

                    attribute = rootElement.Attributes.GetNamedItem("esriNamespace");
                    if (attribute != null && !string.IsNullOrEmpty(attribute.Value)) esriNamespace = attribute.Value;
                }
            }
        }
    }

    private static string CombineAndValidateWebSiteAndFileName(string websitePhysicalPath, string fileName)
    {
        if (!Directory.Exists(websitePhysicalPath))
        {
            throw new DirectoryNotFoundException("Unable to locate website physical path " + websitePhysicalPath);
        }
        string websitePath = websitePhysicalPath;
        if (!websitePath.EndsWith(@"\")) websitePath += @"\";

        string filePath = string.Format("{0}{1}", websitePath, fileName);
        if (!File.Exists(filePath))
        {
            throw new FileNotFoundException("Could not locate file " + filePath);
        }

        return filePath;
    }

}
