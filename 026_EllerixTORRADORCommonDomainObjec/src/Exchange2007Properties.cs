/*
 * Collects the Exchange 2007 mailbox settings: an out-of-office flag plus nested UM, ActiveSync
 * and MRM option objects.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class Exchange2007Properties
		{
			private bool _externalOutOfOfficeMessagesAllowed;
			private UMOptions _umOptions;
			private ActiveSyncOptions _activeSyncOptions;
			private Mrm _MrmOptions;

			/// <summary>
			/// The three nested objects are created here, so their getters return non-null objects
			/// until a caller sets one to null. The out-of-office flag starts false.
			/// </summary>
			public Exchange2007Properties()
			{
				_umOptions = new UMOptions();
				_activeSyncOptions = new ActiveSyncOptions();
				_MrmOptions=new Mrm();
			}


			public bool ExternalOutOfOfficeMessagesAllowed
			{
				get{return _externalOutOfOfficeMessagesAllowed;}
				set{_externalOutOfOfficeMessagesAllowed=value;}
			}
			public UMOptions ExchangeUMOptions
			{
				get{return _umOptions;}
				set{_umOptions = value;}
			}

			public ActiveSyncOptions ExchangeActiveSyncOptions
			{
				get{return _activeSyncOptions;}
				set{_activeSyncOptions = value;}
			}

			public Mrm MrmOptions
			{
				get{return _MrmOptions;}
				set{_MrmOptions=value;}
			}
		}
}
