/*
 * Loads and checks a folder-name translation file. Each line has the form name=translation, and
 * the known default folder names fill matching string properties. ReadTranslationFile reads the
 * file at FilePath into the properties, and VerifyTranslationFile only checks a given file without
 * changing any property. Both read line by line and use getActualAndTranslation to split each
 * line, then match the trimmed, upper-cased name against the same ten folder names.
 */
using System;
using Ellerix.TORRADORCommon.ExceptionHandling;

namespace Ellerix.TORRADORCommon.DomainObjects
{
		[Serializable] 
		 public class LanguageSettings
		{
			/// <summary>
			/// ReadTranslationFile uses this path. VerifyTranslationFile instead takes a file name
			/// argument and ignores this field.
			/// </summary>
			private string _filePath;
			private string _Inbox;
			private string _SentItems;
			private string _Outbox;
			private string _Calendar;
			private string _Contacts;
			private string _Journal;
			private string _Tasks;
			private string _Drafts;
			private string _DeletedItems;
			private string _Notes;
		
			public LanguageSettings(string filePath)
			{
				_filePath = filePath;
			}

		
			/// <summary>
			/// Lines are processed in order, so when a name appears twice the later line wins.
			/// Unknown names and blank lines match no case and are skipped, and folders that are
			/// never named keep their previous values. Example: "sent items = Gesendet " gives
			/// actual "SENT ITEMS" after ToUpper and Trim, so SentItems becomes "Gesendet".
			/// </summary>
			public void ReadTranslationFile()
			{
				// A null or empty path fails before any file access with a TorradorException that
				// wraps the NullReference message.
				if(_filePath==null || _filePath.Equals(""))
					throw new TorradorException(string.Format(TorradorException.NullReference,"Translation file name "));

				System.IO.StreamReader reader; 

				string lineData = string.Empty;
				string actual = string.Empty;
				string trans = string.Empty;	
				
				try
				{
					reader = System.IO.File.OpenText(_filePath);
					// Peek returns -1 at the end of the stream, so the loop runs once for each
					// line, including the last line when it has no line break.
					while(reader.Peek()!=-1)
					{
						lineData = reader.ReadLine();
						getActualAndTranslation(lineData,ref actual,ref  trans);

						switch(actual.ToUpper().Trim())
						{
							case "INBOX" :
								this.Inbox = trans.Trim();
								break;
							case "SENT ITEMS" :
								this.SentItems = trans.Trim();
								break;

							case "OUTBOX" :
								this.Outbox = trans.Trim();
								break;

							case "CALENDAR" :
								this.Calendar = trans.Trim();
								break;

							case "CONTACTS" :
								this.Contacts = trans.Trim();
								break;

							case "JOURNAL" :
								this.Journal = trans.Trim();
								break;

							case "TASKS" :
								this.Tasks = trans.Trim();
								break;

							case "DRAFTS" :
								this.Drafts = trans.Trim();
								break;

							case "DELETED ITEMS":
								this.DeletedItems = trans.Trim();
								break;
							
							case "NOTES" :
								this.Notes = trans.Trim();
								break;

						}	
					}
						
					reader.Close();
					
				}

				catch(System.IO.FileNotFoundException ex)
				{
					// Only these three IO failures are turned into TorradorException codes. Other
					// exceptions, such as DirectoryNotFoundException, pass to the caller
					// unchanged.
					throw new TorradorException(TorradorException.FileNotFound);
				}
			
				catch(System.IO.PathTooLongException ex)
				{
					throw new TorradorException(TorradorException.FilePathTooLong);
				}	
				catch(UnauthorizedAccessException ex)
				{
					throw new TorradorException(TorradorException.FileUnauthorizedAccess);
				}	
		
			}
		
		
			/// <summary>
			/// Splits the line at its first '=', so any later '=' stays in the translation. For
			/// example, "Notes=A=B" gives actual "Notes" and trans "A=B". A null or empty line sets
			/// both outputs to empty, so the caller's switch matches nothing.
			/// </summary>
			private void getActualAndTranslation(string lineData,ref string actual, ref string trans)
			{
				if(lineData==null || lineData==string.Empty)
				{
					actual = string.Empty;
					trans=  string.Empty;
				}

				else if(!(lineData.IndexOf("=")==-1))
				{
					actual = lineData.Substring(0,lineData.IndexOf("="));
					trans = lineData.Substring(lineData.IndexOf("=")+1);
				}

				return ;

			}

			/// <summary>
			/// Returns false at the first known folder name with an empty translation; an early
			/// return also closes the reader. Missing names are not checked.
			/// </summary>
			public bool VerifyTranslationFile(string fileName)
			{
				System.IO.StreamReader reader = null; 

				string lineData = string.Empty;
				string actual = string.Empty;
				string trans = string.Empty;

				try
				{
					// This uses the argument rather than FilePath, and no property is set during
					// the check.
					reader = System.IO.File.OpenText(fileName);
					while(reader.Peek()!=-1)
					{
						lineData = reader.ReadLine();
						getActualAndTranslation(lineData,ref actual,ref  trans);

						switch(actual.ToUpper().Trim())
						{
							case "INBOX" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "SENT ITEMS" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "OUTBOX" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "CALENDAR" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "CONTACTS" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "JOURNAL" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "TASKS" :
								if(trans.Trim().Length==0)
									return false;
								break;

							case "DRAFTS" :
								if(trans.Trim().Length==0)
									return false;
								break;
								
							case "DELETED ITEMS":
								if(trans.Trim().Length==0)
									return false;
								break;
							case "NOTES" :
								if(trans.Trim().Length==0)
									return false;
								break;

						}	
					}
				
					reader.Close();
					return true;
				 

				}
				catch(Exception exception)
				{
					// The finally block below closes the reader on every path out of the try,
					// including the early returns of false.
					throw exception;
				}
				finally
				{
					if(reader!=null)
						reader.Close();
				}

			}
		
			/// <summary>
			/// With this constructor FilePath starts null, so ReadTranslationFile throws until
			/// FilePath is set.
			/// </summary>
			public LanguageSettings()
			{
			
			}

			public  string  FilePath
			{
				get{return _filePath;}
				set{_filePath=value;}
			}
			public  string Inbox
			{
				get {return _Inbox;}
				set {_Inbox=value;}
			}
			public  string SentItems
			{
				get {return _SentItems;}
				set {_SentItems = value;}
			}
			public  string Outbox
			{
				get {return _Outbox;}
				set {_Outbox=value;}
			}
	
			public  string Calendar
			{
				get {return _Calendar;}
				set {_Calendar=value;}
			}
			public  string  Contacts
			{
				get {return _Contacts;}
				set {_Contacts=value;}
			}
			public  string Journal
			{
				get {return _Journal;}
				set {_Journal=value;}
			}

			public  string Tasks
			{
				get {return _Tasks;}
				set {_Tasks=value;}
			}

			public  string Drafts
			{
				get {return _Drafts;}
				set {_Drafts=value;}
			}
			public  string DeletedItems
			{
				get {return _DeletedItems;}
				set {_DeletedItems=value;}
			}

			public  string Notes
			{
				get {return _Notes;}
				set {_Notes=value;}
			}
	
			
		}

}
