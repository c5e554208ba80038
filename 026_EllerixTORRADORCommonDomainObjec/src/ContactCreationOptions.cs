/*
 * Groups the options for creating contacts: SMTP namespace options, a location in the source, and
 * four flags. The constructor gives every field a value, with non-null nested options, an empty
 * location and false flags. Unlike the other option classes it has no string serialization
 * methods.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class ContactCreationOptions
		{
			private SmtpNamespaceOptions _smtpNamespaceOptions;
			private string _contactLocationInSource;
			private bool _deliverMailtoSourceAndTarget;
			private bool _hideContactFromAddressBook;
			private bool _addContactToDistribution;
			private bool _sameLocationAsSource;

			public ContactCreationOptions()
			{
				_smtpNamespaceOptions = new SmtpNamespaceOptions();
				_contactLocationInSource = string.Empty;
				_deliverMailtoSourceAndTarget = false;
				_hideContactFromAddressBook = false;
				_addContactToDistribution = false;
				_sameLocationAsSource = false;
			}


			public  string ContactLocationInSource
			{
				get{return _contactLocationInSource;}
				// A null value is ignored and the old value is kept, so the location set through
				// this property is never null. For example, setting "OU=X" and then null leaves
				// "OU=X".
				set{if(value!=null) _contactLocationInSource=value;}
			}

			public   bool DeliverMailtoSourceAndTarget
			{
				get{return _deliverMailtoSourceAndTarget;}
				set{_deliverMailtoSourceAndTarget=value;}
			}

			public   bool HideContactFromAddressBook
			{
				get{return _hideContactFromAddressBook;}
				set{_hideContactFromAddressBook=value;}
			}


			public  bool AddContactToDistribution
			{
				get{return _addContactToDistribution;}
				set{_addContactToDistribution=value;}
			}

			public   bool SameLocationAsSource
			{
				get{return _sameLocationAsSource;}
				set{_sameLocationAsSource=value;}
			}

			/// <summary>
			/// This setter has no null check, so a caller can replace the nested options with null.
			/// </summary>
			public    SmtpNamespaceOptions SmtpNamespaceOption
			{
				get{return _smtpNamespaceOptions;}
				set{_smtpNamespaceOptions=value;}
			}
		}
}
