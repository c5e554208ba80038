/*
 * Holds the directory and messaging environment for a run: a domain controller, Exchange
 * organization info and a MAPI account and password, all read and written through plain
 * properties. ToSerializedString and FromSerializedString turn an instance into a string and back
 * through HelperClass.
 */
using System;
using System.Diagnostics;
using static Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class ADEnvironment
		{
		    private EllerixDomainController _domainController;				
			private  EllerixADHelperClass.EllerixADHelper.EXOrgInfo _ExchangeOrgInfo;
			/// <summary>
			/// DebuggerBrowsableState.Never keeps this field out of the debugger's variable
			/// windows, and the same is done for the password field below.
			/// </summary>
			[
				 DebuggerBrowsable(DebuggerBrowsableState.Never)
			]
			private string _MapiAccount;

			[
				 DebuggerBrowsable(DebuggerBrowsableState.Never)
			]
			private string _MapiPassword;

			public string ToSerializedString()
			{
				byte[] serialized_data = HelperClass.Serialize(this);
				return HelperClass.ByteArrayToString(serialized_data);
			}

			
			/// <summary>
			/// Builds and returns a new instance from a string made by ToSerializedString and
			/// leaves this instance as it is. The cast throws if the decoded object is not an
			/// ADEnvironment.
			/// </summary>
			public ADEnvironment FromSerializedString(string serializedData)
			{
				byte[] serialized_data = HelperClass.ConvertToByteArray(serializedData);
				return (ADEnvironment) HelperClass.DESerialize(serialized_data);
			}

			public EllerixADHelperClass.EllerixADHelper.EXOrgInfo ExchangeOrgInfo
			{
				get {return _ExchangeOrgInfo;}
				set {_ExchangeOrgInfo=value;}
			}

	        public EllerixDomainController DomainController
	        {
	            get { return _domainController; }
	            set {_domainController = value; }
	        }

	        public string MapiAccount
			{
				get => _MapiAccount;
				set => _MapiAccount = value;
			}

			public string MapiPassword
			{
				get => _MapiPassword;
				set => _MapiPassword = value;
			}

			/// <summary>
			/// Both references start as null, and the MAPI strings stay null until they are set.
			/// </summary>
			public ADEnvironment()
			{
				_domainController=null;
				_ExchangeOrgInfo = null;
			}
		}
}
