/*
 * Holds the mailbox data migration choices: which parts of a mailbox to migrate, whether to skip
 * messages above a size or older than a number of days, and whether to disconnect and reprovision
 * the mailbox. Each skip flag is paired with a limit value, but the class does not tie them
 * together or check the limits. The empty constructor leaves every flag false and both limits at
 * 0. ToSerializedString and FromSerializedString round-trip the object through a string.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class DataMigrationOptions
		{
			private  bool _migrateMailboxFoldersAndData;
			private  bool _migrateMailboxRules;
			private  bool _migrateAndTranslateMailboxDelegates;
			private  bool _migrateAndTranslateSendOnBehalfRights;
			private  bool _DoNotMigrateOverMsgSize;
			/// <summary>
			/// The size limit is a long, so it can hold values beyond the int range. It pairs with
			/// DoNotMigrateOverMsgSize.
			/// </summary>
			private  long _restrictedMessagesSize;
			private  bool _DoNotMigrateMsgOverDays;
			/// <summary>
			/// The age limit in days pairs with DoNotMigrateMsgOverDays. Negative values are not
			/// rejected here.
			/// </summary>
			private int  _restrictedMessagesLifeDays;
			private  bool _disconnectAndReprovisionMailbox;


			public DataMigrationOptions()
			{
			}

			public string ToSerializedString()
			{
				byte[] serialized_data = HelperClass.Serialize(this);
				return HelperClass.ByteArrayToString(serialized_data);
			}

			/// <summary>
			/// Returns a new object decoded from a string made by ToSerializedString, and the cast
			/// throws if the data holds another type.
			/// </summary>
			public DataMigrationOptions FromSerializedString(string serializedData)
			{
				byte[] serialized_data = HelperClass.ConvertToByteArray(serializedData);
				return (DataMigrationOptions) HelperClass.DESerialize(serialized_data);
			}

			
			public bool MigrateMailboxFoldersAndData
			{
				get{return _migrateMailboxFoldersAndData;}
				set{_migrateMailboxFoldersAndData=value;}
			}

			public bool MigrateMailboxRules
			{
				get{return _migrateMailboxRules;}
				set{_migrateMailboxRules=value;}
			}
			public bool MigrateAndTranslateMailboxDelegates
			{
				get{return _migrateAndTranslateMailboxDelegates;}
				set{_migrateAndTranslateMailboxDelegates=value;}
			}
			public bool MigrateAndTranslateSendOnBehalfRights
			{
				get{return _migrateAndTranslateSendOnBehalfRights;}
				set{_migrateAndTranslateSendOnBehalfRights=value;}
			}
			public bool DoNotMigrateMsgOverDays
			{
				get{return _DoNotMigrateMsgOverDays;}
				set{_DoNotMigrateMsgOverDays=value;}
			}
			
			/// <summary>
			/// The setter takes any long, including zero or negative values, with no check.
			/// </summary>
			public long RestrictedMessagesSize
			{
				get{return _restrictedMessagesSize;}
				set{_restrictedMessagesSize=value;}
			}
			public bool DoNotMigrateOverMsgSize
			{
				get{return _DoNotMigrateOverMsgSize;}
				set{_DoNotMigrateOverMsgSize=value;}
			}

			public int RestrictedMessagesLifeDays
			{
				get{return _restrictedMessagesLifeDays;}
				set{_restrictedMessagesLifeDays=value;}
			}
			public bool DisconnectAndReprovisionMailbox
			{
				get{return _disconnectAndReprovisionMailbox;}
				set{_disconnectAndReprovisionMailbox=value;}
			}
		}
}
