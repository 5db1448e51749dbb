using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Reflection;
using System.Xml;

using System.Web;
using System.Web.SessionState;
using ESRI.ArcGIS.ADF.ApplicationBuilder;

public abstract class ManagerApplication
{
    static string ModulesXmlFile = "~/Modules/ManagerConfig.xml";
    static string ApplicationHelpTopicsString = "ManagerApplicationHelpTopics";
    static string ManagerModulesString = "ManagerModules";

    public static List<IManagerModule> GetModulesForUser()
    {
         List<IManagerModule> allModules = GetAllManagerModules();

         return allModules;
    }

    public static IManagerMenuItem FindMenuItem(string moduleId, string menuItemId)
    {
        IManagerMenuItem result = null;

        IManagerModule module = FindModuleById(moduleId);
        if (module != null)
        {
            result = FindMenuItemForModule(module, menuItemId);            
        }

        return result;
    }

    /// <summary>
    /// Finds the module for the specified module id, otherwise null.
    /// </summary>
    public static IManagerModule FindModuleById(string moduleId)
    {
        List<IManagerModule> modules = GetAllManagerModules();
        IManagerModule module = null;

        foreach (IManagerModule m in modules)
        {
            if (string.Compare(m.ID, moduleId, true) == 0)
            {
                module = m;
                break;
            }
        }

        return module;
    }

    /// <summary>
    /// Searches the specified module's menu items for the
    /// item with the specified id.
    /// </summary>
    /// <returns>Returns null if not found.</returns>
    private static IManagerMenuItem FindMenuItemForModule(IManagerModule module, string menuItemId)
    {
        IManagerMenuItem foundItem = null;
        if (module.MenuItems != null)
        {
            foreach (IManagerMenuItem mi in module.MenuItems)
            {
                if (string.Compare(mi.ID, menuItemId, true) == 0)
                {
                    foundItem = mi;
                    break;
                }
            }
        }

        return foundItem;
    }
    /// <summary>
    /// Reads a list of ManagerModule objects from the application's manager configuration XML file.
    /// This application variable is only meant to be read once - so if you do need to make it update
    /// at run time for some reason, you'll need to null it out first.
    /// </summary>
    public static List<IManagerModule> GetAllManagerModules()
    {
        if (HttpContext.Current.Application[ManagerModulesString] == null)
        {
            List<IManagerModule> managerModules = new List<IManagerModule>();

            string modulesXmlPath = HttpContext.Current.Server.MapPath(ModulesXmlFile);
            Debug.Assert(System.IO.File.Exists(modulesXmlPath), "Could not find Modules.xml. Tried looking under " + modulesXmlPath);
            
            XmlDocument doc = new XmlDocument();
            doc.Load(modulesXmlPath);

            XmlNodeList nodes = doc.SelectNodes(@"/Modules/Module");
            foreach (XmlNode node in nodes)
            {
                string moduleId = Utility.GetXmlAttribute(node, "id");
                string modulePath = Utility.GetXmlAttribute(node, "path");
                string moduleAssembly = Utility.GetXmlAttribute(node, "assembly");
                string moduleProvider = Utility.GetXmlAttribute(node, "moduleProvider");

                //Create module provider instances to create IManagerModule objects on
                IManagerModuleProvider modProvider = null;

                if (moduleAssembly.CompareTo(@"*") == 0)
                {
                    modProvider = Activator.CreateInstance(Type.GetType(moduleProvider)) as IManagerModuleProvider;
                }
                else
                {
                    modProvider = Activator.CreateInstance(moduleAssembly, moduleProvider).Unwrap() as IManagerModuleProvider;
                }

                managerModules.Add(modProvider.GetManagerModule(moduleId, modulePath));
            }

            //Put the list into application memory.
            HttpContext.Current.Application[ManagerModulesString] = managerModules;
        }
        return HttpContext.Current.Application[ManagerModulesString] as List<IManagerModule>;
    
    }

    public static List<IHelpTopic> GetManagerApplicationHelpTopics()
    {
        if (HttpContext.Current.Application[ApplicationHelpTopicsString] == null)
        {
            XmlDocument doc = new XmlDocument();
            string path = HttpContext.Current.Server.MapPath(ModulesXmlFile);
            if (!System.IO.File.Exists(path)) 
            {
                throw new System.ApplicationException(
                string.Format("Could not find Modules.xml. I looked under {0}. Please check if it exists.", path));
            }

            doc.Load(path);

            //Create the list that will be populated from the XML file and stored in the HttpContext.Current.Application
            List<IHelpTopic> helpTopics = new List<IHelpTopic>();

            XmlNodeList nodes = doc.SelectNodes(@"/Modules/HelpTopics/HelpTopic");
            foreach (XmlNode node in nodes)
            {
                //Create the class we'll store the info in.
                HelpTopic ht = new HelpTopic();
                ht.TopicID = Utility.GetXmlAttribute(node, "id");

                //Query the resourceid and get the resource string if defined
                string resourceId = Utility.GetXmlAttribute(node, "resourceid");
                ht.DisplayText = HttpContext.GetGlobalResourceObject("ManagerResources", resourceId) as string;
                
                //If no resource string was present, use the resource id
                ht.DisplayText = ht.DisplayText ?? resourceId;

                ht.HelpLinkUrl = Utility.GetXmlAttribute(node, "url");

                //See if the visible attribute is present.
                bool visible;
                if (bool.TryParse(Utility.GetXmlAttribute(node, "visible"), out visible))
                {
                    ht.Visible = visible;
                }

                helpTopics.Add(ht);
            }

            HttpContext.Current.Application[ApplicationHelpTopicsString] = helpTopics;
        }

        return HttpContext.Current.Application[ApplicationHelpTopicsString] as List<IHelpTopic>;
    }

    private static IManagerModuleProvider GetManagerModuleProvider(string moduleId)
    {
        string modulesXmlPath = HttpContext.Current.Server.MapPath(ModulesXmlFile);
        Debug.Assert(System.IO.File.Exists(modulesXmlPath), "Could not find Modules.xml. Tried looking under " + modulesXmlPath);

        XmlDocument doc = new XmlDocument();
        doc.Load(modulesXmlPath);

        XmlNode node = null;
        foreach (XmlNode candidate in doc.SelectNodes(@"Modules/Module"))
        {
            XmlAttribute idAttribute = candidate.Attributes["id"];
            if (idAttribute != null && idAttribute.Value == moduleId)
            {
                node = candidate;
                break;
            }
        }
        Debug.Assert(node != null);
        string moduleAssembly = Utility.GetXmlAttribute(node, "assembly");
        string moduleProvider = Utility.GetXmlAttribute(node, "moduleProvider");

        //Create module provider instances to create IManagerModule objects on
        IManagerModuleProvider modProvider = null;

        if (moduleAssembly.CompareTo(@"*") == 0)
        {
            modProvider = Activator.CreateInstance(Type.GetType(moduleProvider)) as IManagerModuleProvider;
        }
        else
        {
            modProvider = Activator.CreateInstance(moduleAssembly, moduleProvider).Unwrap() as IManagerModuleProvider;
        }

        return modProvider;
    }
}
