/*
 * Stores client profile provisioning choices: five flags and the location of a profile control
 * file, each with a plain get/set property. The empty constructor leaves every flag false and the
 * location null. The whole object can be turned into a string and back with ToSerializedString and
 * FromSerializedString.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class ClientProfileProvisioning
		{

		    private bool _useEllerixProfileManager;
		    private string _profileControlFileLocation;
		    private bool _HidePMSplashScreen;
			private bool _shutdownOutlookClient;
			private bool _outlookToPopulateInfo;
			private bool _outlookToUpdateReminderDB;


			public ClientProfileProvisioning()
			{
			}

			public bool UseEllerixProfileManager
			{
				get {return _useEllerixProfileManager;}
				set{_useEllerixProfileManager=value;}
			}

			public string ProfileControlFileLocation
			{
				get {return _profileControlFileLocation;}
				set {_profileControlFileLocation=value;}
			}

			public bool HidePMSplashScreen
			{
				get {return _HidePMSplashScreen;}
				set{_HidePMSplashScreen=value;}
			}

			public bool ShutdownOutlookClient
			{
				get {return _shutdownOutlookClient;}
				set {_shutdownOutlookClient=value;}
			}

			public bool OutlookToPopulateInfo
			{
				get{return _outlookToPopulateInfo;}
				set{_outlookToPopulateInfo=value;}
			}

			public bool OutlookToUpdateReminderDB
			{
				get{return _outlookToUpdateReminderDB;}
				set{_outlookToUpdateReminderDB=value;}
			}

			/// <summary>
			/// Serializes this object with HelperClass and encodes the bytes as a string, so it can
			/// be stored or passed as text.
			/// </summary>
			public string ToSerializedString()
			{
				byte[] serialized_data = HelperClass.Serialize(this);
				return HelperClass.ByteArrayToString(serialized_data);
			}

			/// <summary>
			/// Reverses ToSerializedString and returns a new object; the current instance is not
			/// changed.
			/// </summary>
			public ClientProfileProvisioning FromSerializedString(string serializedData)
			{
				byte[] serialized_data = HelperClass.ConvertToByteArray(serializedData);
				return (ClientProfileProvisioning) HelperClass.DESerialize(serialized_data);
			}
		}
}
