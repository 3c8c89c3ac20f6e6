using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using System.Linq;

using Microsoft.Exchange.WebServices.Data;

namespace ExchangeMailExtractor
{
   public partial class ExchangeMail
    {
        /// <summary>
        /// Download Item as .eml (Single File)        
        /// </summary>
        /// <param name="itemToDownload"></param> 
        public void DownloadItemAsEml(Item itemToDownload)
        {
            // Only messages whose Id matches an entry in this XML list are saved. An entry's
            // AttachmentName narrows the attachment download to one attachment.
            itemIdsElement = ItemIds;
            try
            {
                String compare = itemToDownload.Id.ToString();

                foreach (XElement xElement in itemIdsElement.Elements())
                {
                    String itemId = null;
                    String itemAttachmentName = null;

                    if (!string.IsNullOrEmpty(xElement.Attribute("Id").Value))
                    {
                        itemId = xElement.Attribute("Id").Value;
                    }

                    if (xElement.Attribute("AttachmentName") != null)
                    {
                        if (!string.IsNullOrEmpty(xElement.Attribute("AttachmentName").Value))
                        {
                            itemAttachmentName = xElement.Attribute("AttachmentName").Value;
                        }
                    }

                    // The Id is compared as a string, so the stored Id must match
                    // Item.Id.ToString() exactly.
                    if (itemId == compare)
                    {
                        // The value of downloadMode selects the mode. "Items" saves the whole message as
                        // MIME, and "Attachments" saves only matching attachments. Any other value
                        // saves nothing.
                        if (downloadMode == "Items")
                        {
                            //Bind the item
                            itemToDownload.Load(new PropertySet(ItemSchema.MimeContent));
                            var mimecontent = itemToDownload.MimeContent;
                            var content = mimecontent.Content;

                            itemToDownload.Load();
                            string strsubject = null;
                            if (itemToDownload.Subject != null)
                            {
                                var strsubject1 = itemToDownload.Subject;
                                // Every match of invalidFileNamePattern is removed from the subject before it
                                // becomes a file name. A null subject stays null, and
                                // concatenation treats it as empty, so the file is named just
                                // ".eml".
                                strsubject = Regex.Replace(strsubject1, invalidFileNamePattern, string.Empty);
                            }

                            // downloadFolder is joined with no separator, so it has to end in a directory
                            // separator for the file to land inside that folder.
                            var filename1 = downloadFolder + strsubject + ".eml";
                           
                            if (File.Exists(filename1))
                            {
                                // On a name clash the name gets a counter. If "C:\out\Hi.eml" and
                                // "C:\out\Hi (1).eml" both exist, the file becomes "C:\out\Hi
                                // (2).eml".
                                EnsureFileDoesNotExist(ref filename1);
                                FileStream fs = new FileStream(@"" + filename1.ToString() + "", FileMode.OpenOrCreate, FileAccess.ReadWrite);
                                fs.Write(content, 0, content.Length);
                                fs.Close();
                            }
                            else
                            {
                                FileStream fs = new FileStream(@"" + filename1.ToString() + "", FileMode.OpenOrCreate, FileAccess.ReadWrite);
                                fs.Write(content, 0, content.Length);
                                fs.Close();
                            }
                        }

                        if (downloadMode == "Attachments")
                        {
                            itemToDownload.Load();
                            foreach (Attachment attachment in itemToDownload.Attachments)
                            {
                                try
                                {
                                    if (attachment is FileAttachment)
                                    {
                                        // File attachments are saved only when the stored name
                                        // equals the attachment name exactly, with case counting.
                                        if (itemAttachmentName == attachment.Name)
                                        {
                                            FileAttachment fileAttachment = attachment as FileAttachment;
                                            // Path.GetFileName drops any directory part of the
                                            // attachment name, so the file is written directly
                                            // under downloadFolder. No counter is applied here, so an
                                            // existing file of that name is replaced.
                                            FileStream ns = new FileStream(downloadFolder + Path.GetFileName(attachment.Name), FileMode.Create, FileAccess.ReadWrite);
                                            fileAttachment.Load(ns);
                                            ns.Close();
                                        }
                                    }
                                    else if (attachment is ItemAttachment)
                                    {
                                        if (itemAttachmentName == attachment.Name || string.IsNullOrEmpty(itemAttachmentName))
                                        {
                                            ItemAttachment itemAttachment = attachment as ItemAttachment;
                                            // An item attachment is fetched as MIME and saved as
                                            // an .eml file. The file is named after the parent
                                            // message's subject, not the attached item's.
                                            itemAttachment.Load(new PropertySet(ItemSchema.MimeContent));
                                            var mimecontent = ((Item)(itemAttachment.Item)).MimeContent;
                                            var content1 = mimecontent.Content;

                                            string strsubject = null;
                                            if (itemToDownload.Subject != null)
                                            {
                                                var strsubject1 = itemToDownload.Subject;
                                                strsubject = Regex.Replace(strsubject1, invalidFileNamePattern, string.Empty);
                                            }
                                            var filename1 = downloadFolder + strsubject + ".eml";

                                            if (File.Exists(filename1))
                                            {
                                                EnsureFileDoesNotExist(ref filename1);
                                                FileStream fs = new FileStream(@"" + filename1.ToString() + "", FileMode.OpenOrCreate, FileAccess.ReadWrite);
                                                fs.Write(content1, 0, content1.Length);
                                                fs.Close();
                                            }
                                            else
                                            {
                                                FileStream fs = new FileStream(@"" + filename1.ToString() + "", FileMode.OpenOrCreate, FileAccess.ReadWrite);
                                                fs.Write(content1, 0, content1.Length);
                                                fs.Close();
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure on one attachment is recorded and the loop moves
                                    // on to the next. strError keeps only the most recent message.
                                    strError = ex.Message;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure outside the attachment loop ends the whole download. Only its
                // message is kept in strError.
                strError = e.Message;
            }           
        }

        /// <summary>
        /// The method rewrites filename in place and also returns it. A relative path is first
        /// resolved against the current working directory. If the file is absent, the path comes
        /// back unchanged apart from that resolution.
        /// </summary>
        private static string EnsureFileDoesNotExist(ref string filename)
        {
            if (!Path.IsPathRooted(filename))
                filename = Path.GetFullPath(filename);

            if (File.Exists(filename))
            {
                var filenameWithoutExtension = Path.GetFileNameWithoutExtension(filename);
                // The directory is cut by length, so it keeps its trailing separator. For
                // "C:\out\a.eml" it is "C:\out\".
                var directory = filename.Substring(0, filename.Length - Path.GetFileName(filename).Length);
                var extension = Path.GetExtension(filename);
                var counter = 1;

                // The counter starts at 1 and rises until a free name is found. For "a.eml" the
                // tries are "a (1).eml", "a (2).eml", and so on.
                do
                    filename = Path.Combine(directory, string.Format("{0} ({1}){2}", filenameWithoutExtension, counter++, extension));
                while (File.Exists(filename));
            }

            return filename;
        }

        /// <summary>
        /// This writes the current query into queryDocument and saves it to XmlFileSave. It then
        /// resets the working collections for the next query.
        /// </summary>
        public void SaveQuery()
        {
            if (currentQueries == null || currentQueries.Count == 0)
            {
                // An empty currentQueries falls back to the earlierQueries collection, so a query with no current entries
                // still saves the earlier ones.
                if (currentQueries == null || currentQueries.Count == 0)
                {
                    currentQueries = earlierQueries;
                }
            }

            // An empty IdCollection likewise falls back to IdCollection1.
            if (IdCollection.Count == 0)
            {
                IdCollection = IdCollection1;
            }
           
            // GetInput runs before the elements are added, so the saved elements reflect the
            // latest input.
            GetInput();
            queryDocument.Add(savedCredentials);
            queryDocument.Add(savedFolders);
            queryDocument.Add(savedDownloads);
            queryDocument.Add(savedQueries);
            queryDocument.Add(savedItemIds);
            EnsureFileDoesNotExist(ref queryFilePath);
            queryDocument.Save(XmlFileSave);
            // The saved id collection is kept in lastSavedIds. currentIds, currentQueries and earlierQueries are then replaced with new
            // empty collections, so the next SaveQuery starts with nothing.
            lastSavedIds = currentIds;
            currentIds = null;
            currentIds = new Collection<idCollection>();
            earlierQueries = null;
            currentQueries = null;
            currentQueries = new Collection<qCollection>();
            earlierQueries = new Collection<qCollection>();
        }

        /// <summary>
        /// Each ref argument is overwritten only when its attribute exists and is non-empty.
        /// Otherwise the caller's value stays as the default. A null credentials element leaves all
        /// four unchanged.
        /// </summary>
        private void GetCredentials(ref string strUserName, ref string strPwd, ref string strDomain, ref string strServerName)
        {
            if (credentials != null)
            {
                credentialsElement = credentials;
                if (credentialsElement.Attribute("UserName") != null)
                {
                    if (!string.IsNullOrEmpty(credentialsElement.Attribute("UserName").Value))
                    {
                        strUserName = credentialsElement.Attribute("UserName").Value;
                    }
                }
                if (credentialsElement.Attribute("Password") != null)
                {
                    if (!string.IsNullOrEmpty(credentialsElement.Attribute("Password").Value))
                    {
                        strPwd = credentialsElement.Attribute("Password").Value;
                    }
                }

                if (credentialsElement.Attribute("DomainName") != null)
                {
                    if (!string.IsNullOrEmpty(credentialsElement.Attribute("DomainName").Value))
                    {
                        strDomain = credentialsElement.Attribute("DomainName").Value;
                    }
                }

                if (credentialsElement.Attribute("ServerName") != null)
                {
                    if (!string.IsNullOrEmpty(credentialsElement.Attribute("ServerName").Value))
                    {
                        strServerName = credentialsElement.Attribute("ServerName").Value;
                    }
                }
            }
        }

        /// <summary>
        /// Unlike GetCredentials, an empty attribute here still overwrites the caller's value with "".
        /// SubFolder is the one exception and is skipped when empty.
        /// </summary>
        private void GetFolderCriteria(ref string folderName, ref string fOperator, ref string folderSize, ref bool subFolder, ref string folderPath)
        {
            foldersElement = Folders;
            if (foldersElement != null)
            {
                if (foldersElement.Attribute("FolderName") != null)
                {
                    folderName = foldersElement.Attribute("FolderName").Value;
                }
                if (foldersElement.Attribute("AOperator") != null)
                {
                    fOperator = foldersElement.Attribute("AOperator").Value;
                }
                if (foldersElement.Attribute("FolderSize") != null)
                {
                    folderSize = foldersElement.Attribute("FolderSize").Value;
                }
                if (foldersElement.Attribute("SubFolder") != null)
                {
                    if (!string.IsNullOrEmpty(foldersElement.Attribute("SubFolder").Value))
                    {
                        // Convert.ToBoolean accepts only "True" or "False", ignoring case and
                        // surrounding space. Any other text throws FormatException.
                        subFolder = Convert.ToBoolean(foldersElement.Attribute("SubFolder").Value);
                    }
                }
                if (foldersElement.Attribute("FolderPath") != null)
                {
                    folderPath = foldersElement.Attribute("FolderPath").Value;
                }
            }            
        }

        /// <summary>
        /// As in GetCredentials, DType and FilePath replace the caller's values only when present and
        /// non-empty.
        /// </summary>
        private void GetDownloadSettings(ref string downType, ref string dnPath)
        {
            downloadsElement = Downloads;
            if (downloadsElement != null)
            {
                if (downloadsElement.Attribute("DType") != null)
                {
                    if (!string.IsNullOrEmpty(downloadsElement.Attribute("DType").Value))
                    {
                        downType = downloadsElement.Attribute("DType").Value;
                    }
                }
                if (downloadsElement.Attribute("FilePath") != null)
                {
                    if (!string.IsNullOrEmpty(downloadsElement.Attribute("FilePath").Value))
                    {
                        dnPath = downloadsElement.Attribute("FilePath").Value;
                    }
                }
            }
        }

        /// <summary>
        /// This builds one filter collection from the child elements of Queries. With no element, or no
        /// children, searchfilter is set to null, meaning no filter.
        /// </summary>
        private void AddSearchFilters(ref SearchFilter.SearchFilterCollection searchfilter)
        {
            queriesElement = Queries;
            SearchFilter searchfilter1;
            string lOperator = null;
            string field = null;
            string aOperator = null;
            string value = null;


            // The "From" field is matched against this extended string property, not a schema
            // property.
            ExtendedPropertyDefinition To = new ExtendedPropertyDefinition(
                                                    0x0C1A,
                                                    MapiPropertyType.String);

            List<SearchFilter> searchfilters = new List<SearchFilter>();
            if (Queries != null)
            {
                if (queriesElement.HasElements)
                {
                    // lOperator, field, aOperator and value are declared outside the loop. An
                    // element with an empty attribute inherits the value from the previous
                    // element.
                    foreach (XElement xElement in queriesElement.Elements())
                    {
                        if (xElement.Attribute("LOperator") != null)
                        {
                            if (!string.IsNullOrEmpty(xElement.Attribute("LOperator").Value))
                            {
                                lOperator = xElement.Attribute("LOperator").Value;
                            }
                        }

                        // Field, AOperator and Value must exist on every element. A missing one
                        // throws NullReferenceException here, and this method does not catch it.
                        if (!string.IsNullOrEmpty(xElement.Attribute("Field").Value))
                        {
                            field = xElement.Attribute("Field").Value;
                        }

                        if (!string.IsNullOrEmpty(xElement.Attribute("AOperator").Value))
                        {
                            aOperator = xElement.Attribute("AOperator").Value;
                        }

                        if (!string.IsNullOrEmpty(xElement.Attribute("Value").Value))
                        {
                            value = xElement.Attribute("Value").Value;
                        }                       

                        if (field == "From")
                        {                         
                            // Text fields use substring matching, so "abc" also matches "xabcx".
                            searchfilters.Add(searchfilter1 = new SearchFilter.ContainsSubstring(To, value));
                        }
                    
                        else if (field == "Subject")
                        {
                            searchfilters.Add(searchfilter1 = new SearchFilter.ContainsSubstring(ItemSchema.Subject, value));
                        }
                        else if (field == "To")
                        {
                            searchfilters.Add(searchfilter1 = new SearchFilter.ContainsSubstring(ItemSchema.DisplayTo, value));
                        }
                        else if (field == "Size")
                        {
                            // Each comparison accepts a symbol or a word, for example ">" or
                            // "GreaterThan". An unrecognised operator adds no filter for that
                            // element.
                            if (aOperator == "=" || aOperator == "EqualTo")
                            {
                                // Size is compared using the raw string from the XML.
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsEqualTo(ItemSchema.Size, value));
                            }
                            else if (aOperator == ">" || aOperator == "GreaterThan")
                            {
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsGreaterThan(ItemSchema.Size, value));
                            }
                            else if (aOperator == ">=" || aOperator == "GreaterThanOrEqualTo")
                            {
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.Size, value));
                            }
                            else if (aOperator == "<" || aOperator == "LessThan")
                            {
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsLessThan(ItemSchema.Size, value));
                            }
                            else if (aOperator == "<=" || aOperator == "LessThanOrEqualTo")
                            {
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsLessThanOrEqualTo(ItemSchema.Size, value));
                            }
                            else if (aOperator == "<>" || aOperator == "NotEqualTo")
                            {
                                searchfilters.Add(searchfilter1 = new SearchFilter.IsNotEqualTo(ItemSchema.Size, value));
                            }
                        }
                        else if (field == "HasAttachments")
                        {
                            // HasAttachments is compared with the raw string value, such as
                            // "true".
                            searchfilters.Add(searchfilter1 = new SearchFilter.IsEqualTo(ItemSchema.HasAttachments, value));
                        }
                        else if (field == "SentDateTime")
                        {
                            if (aOperator == "=" || aOperator == "EqualTo")
                            {
                                // DateTime.Parse uses the current culture and throws
                                // FormatException on text it cannot read.
                                searchfilters.Add(new SearchFilter.IsEqualTo(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                            else if (aOperator == ">" || aOperator == "GreaterThan")
                            {
                                searchfilters.Add(new SearchFilter.IsGreaterThan(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                            else if (aOperator == ">=" || aOperator == "GreaterThanOrEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<" || aOperator == "LessThan")
                            {
                                searchfilters.Add(new SearchFilter.IsLessThan(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<=" || aOperator == "LessThanOrEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsLessThanOrEqualTo(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<>" || aOperator == "NotEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsNotEqualTo(ItemSchema.DateTimeSent, DateTime.Parse(value)));
                            }
                        }
                        else if (field == "RecievedDateTime")
                        {
                            if (aOperator == "=" || aOperator == "EqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsEqualTo(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                            else if (aOperator == ">" || aOperator == "GreaterThan")
                            {
                                searchfilters.Add(new SearchFilter.IsGreaterThan(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                            else if (aOperator == ">=" || aOperator == "GreaterThanOrEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsGreaterThanOrEqualTo(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<" || aOperator == "LessThan")
                            {
                                searchfilters.Add(new SearchFilter.IsLessThan(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<=" || aOperator == "LessThanOrEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsLessThanOrEqualTo(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                            else if (aOperator == "<>" || aOperator == "NotEqualTo")
                            {
                                searchfilters.Add(new SearchFilter.IsNotEqualTo(ItemSchema.DateTimeReceived, DateTime.Parse(value)));
                            }
                        }
                        // The collection is rebuilt after every element from all filters so far.
                        // The last element's LOperator therefore decides how all filters combine.
                        // If no element ever set LOperator, they are joined with Or.
                        if (lOperator == null)
                        {
                            if (field != null || aOperator != null)
                            {
                                // When lOperator is null, field and aOperator are non-null
                                // whenever the earlier reads succeeded, so this Or collection is
                                // built.
                                searchfilter = new SearchFilter.SearchFilterCollection(LogicalOperator.Or, searchfilters.ToArray());
                            }
                        }
                        if (lOperator == "OR")
                        {
                            searchfilter = new SearchFilter.SearchFilterCollection(LogicalOperator.Or, searchfilters.ToArray());
                        }

                        if (lOperator == "AND")
                        {
                            // With "AND", a message must satisfy every filter. With "OR", any one
                            // filter is enough. Other LOperator text leaves the previous
                            // collection in place.
                            searchfilter = new SearchFilter.SearchFilterCollection(LogicalOperator.And, searchfilters.ToArray());
                        }
                    }
                }
                else
                {
                    // Having a Queries element with no children also means no filtering, the same as
                    // a null Queries.
                    searchfilter = null;
                }
            }
            else
            {
                searchfilter = null;
            }
        }
    }
}
