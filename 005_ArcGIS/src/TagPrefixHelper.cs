using System;
using System.Collections.Generic;

/// <summary>
/// Interprets tag prefixes in ASPX and ASCX files.
/// </summary>
public abstract class TagPrefixHelper
{
    /// <summary>
    /// Gets the registered tag prefixes.
    /// </summary>
    /// <param name="aspxFileContents">
    /// The contents of an ASPX file.</param>
    /// <returns>
    /// Returns a TagPrefixCollection.
    /// </returns>
    public static TagPrefixCollection GetRegisteredTagPrefixes(string aspxFileContents)
    {
        TagPrefixCollection tagPrefixCollection = new TagPrefixCollection();

        int tagPositionInFile = -1;

        while(true)
        {
            // Look for the <%@ starting sequence.
            tagPositionInFile = aspxFileContents.IndexOf("<%@", tagPositionInFile + 1);
            if(tagPositionInFile == -1)
            {
                //
                // There are no more '<%@', then end.
                //
                break;
            }

            //
            // Look for the closing '>'.
            //
            int endPositionInFile = aspxFileContents.IndexOf(">", tagPositionInFile + 1);

            //
            // Didn't find the closing '>', so end.
            //
            if(endPositionInFile == -1)
            {
                break;
            }
            
            //
            // Now we have the string that represents the tag.
            //
            string tagName = aspxFileContents.Substring(tagPositionInFile, endPositionInFile - tagPositionInFile);

            if(tagName.IndexOf("Register", StringComparison.InvariantCultureIgnoreCase) > -1)
            {
                string tagNamespace = string.Empty;
                string assemblyName = string.Empty;

                string tagPrefix = GetTagPrefix(tagName, out tagNamespace, out assemblyName);

                if(!String.IsNullOrEmpty(tagPrefix))
                {
                    tagPrefixCollection.AddTagPrefix(new TagPrefix(tagPrefix, tagNamespace, assemblyName));
                }
            }
        }

        return tagPrefixCollection;
    }

    /// <summary>
    /// Finds the tag prefix.
    /// </summary>
    /// <param name="tag">The tag.</param>
    /// <param name="tagNamespace">The tag namespace.</param>
    /// <param name="tagAssembly">The tag assembly.</param>
    /// <returns></returns>
    private static string GetTagPrefix(string tag, out string tagNamespace, out string tagAssembly)
    {
        tagNamespace = string.Empty;
        tagAssembly = string.Empty;

        //
        // Find the first index of "TagPrefix" and look for the
        // starting and ending quotes for the value.
        //
        int indexOfTagPrefix = tag.IndexOf("TagPrefix", StringComparison.InvariantCultureIgnoreCase);
        if(indexOfTagPrefix == -1)
        {
            return string.Empty;
        }


        //
        // Get first position of '"' and if found, the last index of '"'.
        //
        int startPositionOfTagPrefixValue = tag.IndexOf("\"", indexOfTagPrefix + 11);

        if(startPositionOfTagPrefixValue == -1)
        {
            return string.Empty;
        }


        //
        // Now get the substring that starts after the first '"', and the length of that substring
        // is the difference in positions from the end and beginning.
        //
        int startPosition = indexOfTagPrefix + 11;// indexOfTagPrefix + "TagPrefix" + equal sign + 1st quote

        string tagPrefixValue = tag.Substring(startPosition, startPositionOfTagPrefixValue - startPosition);

        //
        // Find the namespace (if it was specified).
        //
        indexOfTagPrefix = tag.IndexOf("namespace", StringComparison.InvariantCultureIgnoreCase);
        if(indexOfTagPrefix == -1)
        {
            //
            // Find the namespace using the old/abbreivated TagName attribute
            //
            indexOfTagPrefix = tag.IndexOf("TagName", StringComparison.InvariantCultureIgnoreCase);

            //
            // Get first position of '"' and if found, the last index of '"'.
            //
            if(indexOfTagPrefix != -1)
            {
                startPositionOfTagPrefixValue = tag.IndexOf("\"", indexOfTagPrefix + 9);

                if(startPositionOfTagPrefixValue != -1)
                {
                    //
                    // Now get the substring that starts after the first '"', and the length of that substring
                    // is the difference in positions from the end and beginning.
                    //
                    startPosition = indexOfTagPrefix + 9;// indexOfTagPrefix + "TagName" + equal sign + 1st quote
                    tagNamespace = tag.Substring(startPosition, startPositionOfTagPrefixValue - startPosition);
                }
            }
        }
        else
        {
            //
            // Get first position of '"' and if found, the last index of '"'.
            //
            startPositionOfTagPrefixValue = tag.IndexOf("\"", indexOfTagPrefix + 11);

            if(startPositionOfTagPrefixValue != -1)
            {
                //
                // Now get the substring that starts after the first '"', and the length of that substring
                // is the difference in positions from the end and beginning.
                //
                startPosition = indexOfTagPrefix + 11;// indexOfTagPrefix + "namespace" + equal sign + 1st quote
                tagNamespace = tag.Substring(startPosition, startPositionOfTagPrefixValue - startPosition);
            }
        }

        //
        // Find the assembly (if it was specified).
        //
        indexOfTagPrefix = tag.IndexOf("assembly", StringComparison.InvariantCultureIgnoreCase);
        if(indexOfTagPrefix != -1)
        {
            //
            // Get first position of '"' and if found, the last index of '"'.
            //
            startPositionOfTagPrefixValue = tag.IndexOf("\"", indexOfTagPrefix + 10);

            if(startPositionOfTagPrefixValue != -1)
            {
                //
                // Now get the substring that starts after the first '"', and the length of that substring
                // is the difference in positions from the end and beginning.
                //

                // indexOfTagPrefix + "assembly" + equal sign + 1st quote
                startPosition = indexOfTagPrefix + 10;
                tagAssembly = tag.Substring(startPosition, startPositionOfTagPrefixValue - startPosition);
                tagAssembly = tagAssembly.Trim();
            }
        }

        return tagPrefixValue;
    }


    /// <summary>
    /// Finds the namespace for tag prefix.
    /// </summary>
    /// <param name="aspxFileContents">The contents of an ASPX file.</param>
    /// <param name="webConfigTagPrefixes">The tagprefixes registered in the Web.Config file.</param>
    /// <param name="tagPrefix">The tag prefix.</param>
    /// <returns>
    /// Return the namespace for the specified tag prefix.
    /// </returns>
    public static string FindNamespaceForTagPrefix(string aspxFileContents, TagPrefixCollection webConfigTagPrefixes, string tagPrefix)
    {
        //
        // Get all the Register tag prefixes declared in the ASPX file.
        //
        TagPrefixCollection tagPrefixes = TagPrefixHelper.GetRegisteredTagPrefixes(aspxFileContents);

        //
        // Copy the tagprefixes in the Web.Config if any.
        //
        tagPrefixes.IncorporateAdditionalTagPrefixes(webConfigTagPrefixes);

        //
        // Get the prefix that we are interested in, otherwise return nothing.
        //
        TagPrefix tagPrefixObj = tagPrefixes.GetTagPrefixByName(tagPrefix);
        return tagPrefixObj == null ? string.Empty : tagPrefixObj.Namespace;
    }

    /// <summary>
    /// Finds the tag prefix for tag.
    /// </summary>
    /// <param name="nameSpace">The namespace.</param>
    /// <param name="assembly">The assembly.</param>
    /// <param name="tagPrefixes">The registered tagprefixes.</param>
    /// <returns>returns the tagPrefix of the specified namespace and assembly.</returns>
    public static TagPrefix FindTagPrefixForTag(string nameSpace, string assembly, List<TagPrefix> tagPrefixes)
    {
        TagPrefix tagPrefix = null;

        foreach(TagPrefix currentTagPrefix in tagPrefixes)
        {
            bool isNameSpaceMatch = string.Compare(currentTagPrefix.Namespace, nameSpace, true) == 0;
            bool isAssemblyMatch = string.Compare(currentTagPrefix.Assembly, assembly, true) == 0;
            if(isNameSpaceMatch && isAssemblyMatch)
            {
                tagPrefix = currentTagPrefix;
                break;
            }
        }

        return tagPrefix;
    }

    /// <summary>
    /// Finds the tag prefix for namespace.
    /// </summary>
    /// <param name="tagPrefixes">The tag prefixes.</param>
    /// <param name="nameSpace">The namespace.</param>
    /// <returns>Return the TagPrefix for the specified namespace. Returns null if not found.
    /// </returns>
    public static TagPrefix FindTagPrefixForNamespace(List<TagPrefix> tagPrefixes, string nameSpace)
    {
        TagPrefix tagPrefix = null;

        foreach(TagPrefix currentTagPrefix in tagPrefixes)
        {
            if(string.Compare(currentTagPrefix.Namespace, nameSpace, true) == 0)
            {
                tagPrefix = currentTagPrefix;
                break;
            }
        }

        return tagPrefix;
    }

    /// <summary>
    /// Finds the tag prefix in list.
    /// </summary>
    /// <param name="tagPrefixes">The tag prefixes.</param>
    /// <param name="tagPrefix">The tag prefix.</param>
    /// <returns>Return the Tagprefix object associated with the tagPrefix value.</returns>
    public static TagPrefix FindTagPrefixInList(List<TagPrefix> tagPrefixes, string tagPrefix)
    {
        TagPrefix tagPrefixReturn = null;

        foreach(TagPrefix currentTagPrefix in tagPrefixes)
        {
            if(string.Compare(currentTagPrefix.Name, tagPrefix, true) == 0)
            {
                tagPrefixReturn = currentTagPrefix;
                break;
            }
        }

        return tagPrefixReturn;
    }

    /// <summary>
    /// Finds the assembly for tag prefix.
    /// </summary>
    /// <param name="tagPrefixes">The registered tagPrefixes.</param>
    /// <param name="tagPrefix">The tag prefix.</param>
    /// <returns>Return the assembly string.</returns>
    public static string FindAssemblyForTagPrefix(List<TagPrefix> tagPrefixes, string tagPrefix)
    {
        // Look for the tag prefix
        TagPrefix tag = FindTagPrefixInList(tagPrefixes, tagPrefix);
        return tag == null ? string.Empty : tag.Assembly;
    }

    /// <summary>
    /// Finds the namespace for tag prefix.
    /// </summary>
    /// <param name="tagPrefixes">The tag prefixes.</param>
    /// <param name="tagPrefix">The tag prefix.</param>
    /// <returns>Return the namespace for the tag prefix.</returns>
    private static string FindNamespaceForTagPrefix(List<TagPrefix> tagPrefixes, string tagPrefix)
    {
        // Look for the tag prefix
        TagPrefix tag = FindTagPrefixInList(tagPrefixes, tagPrefix);
        return tag == null ? string.Empty : tag.Namespace;
    }
}
