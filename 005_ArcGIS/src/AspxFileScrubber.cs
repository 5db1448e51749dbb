using System;

public abstract class AspxFileScrubber
{
    public static string ScrubWebFormText(string webFormText)
    {
        string result = webFormText;
        //The goal of this class is to take the code blocks in aspx files and wrap them
        //in custom tags so that the file can be handled as XML.
        //These tags are:
        //1. Data binding expressions: <%# dataFieldName %>
        //     These are preserved using: <esriDataBindindExpression></esriDataBindindExpression>tags.
        //2. Data evaluation expressions: <%= Container.DisplayIndex + 1 %>
        //     These are preserved using: <esriDataEvalExpression></esriDataEvalExpression> tags.
        //3. Server side expressions: <%$ method.Call %>
        //     These are preserved using: [esriExpression][/esriExpression] tags.
        //4. Server side comments: <%-- <!-- commented out --> --%>
        //     These are preserved using: <esriComment></esriComment> tags.

        int serverSideTagIndex = -1;

        while (true)
        {
            //Find the next expression
            serverSideTagIndex = result.IndexOf("<%", serverSideTagIndex + 1);

            if (serverSideTagIndex == -1)
            {
                //No more Dom expressions. We are done.
                break;
            }

            char operation = result[serverSideTagIndex + 2];
            string startTagReplacementValue = string.Empty;
            string endTagReplacementValue = string.Empty;
            
            bool isCommentBlock = false; 
            switch (operation)
            {
                case '#': //Data binding expression
                    startTagReplacementValue = @"<esriDataBindindExpression><![CDATA[";
                    endTagReplacementValue = @"]]></esriDataBindindExpression>";
                    break;

                case '=': //Data evaluation expression
                    startTagReplacementValue = @"<esriDataEvalExpression><![CDATA[";
                    endTagReplacementValue = @"]]></esriDataEvalExpression>";
                    break;

                case '$': //Server side expression (Web.Config script references)
                    startTagReplacementValue = @"[esriExpression]";
                    endTagReplacementValue = @"[/esriExpression]";
                    break;

                case '-': //Server side comment
                    isCommentBlock = true;
                    startTagReplacementValue = @"<esriComment><![CDATA[";
                    endTagReplacementValue = @"]]></esriComment>";
                    break;

                default: //Other server blocks are kept whole in a CDATA section
                    startTagReplacementValue = @"<![CDATA[<%" + operation;
                    endTagReplacementValue = @"%>]]>";
                    break;
            }

            //Scrub the opening tag.
            serverSideTagIndex += 3;

            //Find the next closing tag
            int serverSideTagEndingIndex = result.IndexOf("%>", serverSideTagIndex);
            if (serverSideTagEndingIndex == -1)
            {
                //No closing tag. We have crossed over into Html territory.
                break;
            }

            int length = serverSideTagEndingIndex - serverSideTagIndex;

            string tagExpression = result.Substring(serverSideTagIndex, length);
            
            //Special case - if this is a Comment block we need to check for wrapping markup comments.
            //For example:
            ///* !Macro MAP_ELEMENT_COMMENT */
            //<%--<esriMapElement xsi:type="esriMapDataFrame" Version="9.3">
            //	<Extent xsi:type="esriEnvelope">
            //		<XMin>-3.1397183396112686E-14</XMin>
            //		<YMin>-3.1867200499919536E-14</YMin>
            //		<XMax>2.0100598173951898E-14</XMax>
            //		<YMax>3.94430452610506E-14</YMax>
            //	</Extent>
            //</esriMapElement>--%>
            if (isCommentBlock && tagExpression.IndexOf(@"MAP_ELEMENT_COMMENT") > -1)
            {
                //Replace startTagReplacementValue and endTagReplacementValue
                startTagReplacementValue = @"<esriComment><esriMapElementComment>";
                endTagReplacementValue = @"</esriMapElementComment></esriComment>";
                // DeScrubWebFormText writes the marker and the comment's dashes back: only the element is kept
                tagExpression = tagExpression.Substring(tagExpression.IndexOf(@"MAP_ELEMENT_COMMENT") + @"MAP_ELEMENT_COMMENT".Length);
                if (tagExpression.EndsWith("--"))
                    tagExpression = tagExpression.Substring(0, tagExpression.Length - 2);
            }

            //Assemble all of the bits and pieces back together.
            string head = result.Substring(0, serverSideTagIndex - 3);
            string tail = result.Substring(serverSideTagEndingIndex + 2);
            result = head + startTagReplacementValue + tagExpression + endTagReplacementValue + tail;

            //Reset the serverSideTagIndex to a value that will allow us to continue running
            serverSideTagIndex = result.Length - tail.Length - 1;
        }

        return result;
    }

    public static string DeScrubWebFormText(string webformText)
    {
        webformText = webformText.Replace(@"<esriXmlComment>", @"<!--");
        webformText = webformText.Replace(@"</esriXmlComment>", @"-->");
        webformText = webformText.Replace(@"<esriDataBindindExpression><![CDATA[", @"<%#");
        webformText = webformText.Replace(@"<esriDataEvalExpression><![CDATA[", @"<%=");
        webformText = webformText.Replace(@"[esriExpression]", @"<%$");
        webformText = webformText.Replace(@"<![CDATA[<%", @"<%");
        webformText = webformText.Replace(@"<esriMapElementComment>", @"MAP_ELEMENT_COMMENT");
        webformText = webformText.Replace(@"</esriMapElementComment>", string.Empty);
        webformText = webformText.Replace(@"<esriComment><![CDATA[", @"<%-");

        //These two values are only used for <esriDataBindindExpression> and <esriDataEvalExpression> tags.
        webformText = webformText.Replace(@"]]></esriDataBindindExpression>", @"%>");
        webformText = webformText.Replace(@"]]></esriDataEvalExpression>", @"%>");

        //This value is only used for [esriExpression][/esriExpression] tags.
        webformText = webformText.Replace(@"[/esriExpression]", @"%>");
        webformText = webformText.Replace(@"%>]]>", @"%>");

        //These two values are only used for <esriComment></esriComment> tags.
        webformText = webformText.Replace(@"]]></esriComment>", @"%>");
        webformText = webformText.Replace(@"<esriComment>", @"<%--");
        webformText = webformText.Replace(@"</esriComment>", @"--%>");

        return webformText;
    }
}
