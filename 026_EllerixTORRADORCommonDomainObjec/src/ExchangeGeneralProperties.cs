/*
 * Carries the general Exchange mailbox settings applied in a batch: language selection and an
 * optional language mapping file, message size and recipient limits, storage limits, and a set of
 * UIOptionsSet choices for address list visibility, priority downgrade and each client access
 * protocol. Every field is exposed through a plain get/set property with no validation.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class ExchangeGeneralProperties
		{
			/// <summary>
			/// The batch language is described by two pairs of fields: this flag pairs with the
			/// selected language string, and the mapping-file flag pairs with the mapping-file
			/// path. The class does not enforce either pairing.
			/// </summary>
			private bool _exchApplyLanguageToBatch;
			private bool _exch2013UseLanguageMappingFile;
			private SizeLimit _sendingMessageSizeLimit;
			private SizeLimit _receivingMessageSizeLimit;
			private SizeLimit _recipientLimit;
			private StorageLimit _storageLimits;
			private UIOptionsSet _hideFromExchangeAddressList;
			private UIOptionsSet _downgradeHighPriorityMailBound;
			private UIOptionsSet  _SetOWAAccess;

			private string _exchSelectedBatchLanguage;
			private string _exch2013LanguageMappingFile;
			private UIOptionsSet _setOAAccess;
			private UIOptionsSet _setEWS;
			private UIOptionsSet _setMapiAccess;
			private UIOptionsSet _setIMAP4Access;
			private UIOptionsSet _setPop3Access;

            /// <summary>
            /// Only the three SizeLimit objects and the StorageLimit are created, so those getters
            /// start non-null. The strings stay null, and the UIOptionsSet fields keep their
            /// default values until they are set.
            /// </summary>
            public ExchangeGeneralProperties() 
            {
                _sendingMessageSizeLimit = new SizeLimit();
                _receivingMessageSizeLimit = new SizeLimit();
                _recipientLimit = new SizeLimit();
                _storageLimits = new StorageLimit();
            }

		    public string ExchSelectedBatchLanguage
			{
				get{return _exchSelectedBatchLanguage;}
				set{_exchSelectedBatchLanguage=value;}
			}
			public bool ExchApplyLanguageToBatch
			{
				get{return _exchApplyLanguageToBatch;}
				set{_exchApplyLanguageToBatch=value;}
			}

			public bool Exch2013UseLanguageMappingFile
			{
				get{return _exch2013UseLanguageMappingFile;}
				set{_exch2013UseLanguageMappingFile=value;}
			}

			public string Exch2013LanguageMappingFile
			{
				get{return _exch2013LanguageMappingFile;}
				set{_exch2013LanguageMappingFile=value;}
			}

			/// <summary>
			/// The public name differs from the field it uses: Outlook Anywhere access is stored in
			/// _setOAAccess.
			/// </summary>
			public UIOptionsSet SetOutlookAnywhere
			{
				get{return _setOAAccess;}
				set{_setOAAccess=value;}
			}

			/// <summary>
			/// This property reads and writes _setEWS.
			/// </summary>
			public UIOptionsSet SetEASAccess
			{
				get{return _setEWS;}
				set{_setEWS=value;}
			}

			public UIOptionsSet SetMapiAccess
			{
				get{return _setMapiAccess;}
				set{_setMapiAccess=value;}
			}

			public UIOptionsSet SetIMAP4Access
			{
				get{return _setIMAP4Access;}
				set{_setIMAP4Access = value;}
			}

			public UIOptionsSet SetPOP3Access
			{
				get{return _setPop3Access;}
				set{_setPop3Access=value;}
			}

			/// <summary>
			/// The OWA access field sits with the earlier group of fields, apart from the other
			/// access settings.
			/// </summary>
			public UIOptionsSet SetOWAAccess
			{
				get {return _SetOWAAccess;}
				set{_SetOWAAccess = value;}
			}
			
			public SizeLimit SendingMessageSizeLimit
			{
				get{return _sendingMessageSizeLimit;}
				set{_sendingMessageSizeLimit=value;}
			}

			public SizeLimit ReceivingMessageSizeLimit
			{
				get{return _receivingMessageSizeLimit;}
				set{_receivingMessageSizeLimit = value;}
			}

			/// <summary>
			/// The recipient limit is stored as a SizeLimit, the same type used for the message
			/// size limits.
			/// </summary>
			public SizeLimit RecipientLimit
			{
				get{return _recipientLimit;}
				set{_recipientLimit = value;}
			}

			public StorageLimit StorageLimits
			{
				get{return _storageLimits;}
				set{_storageLimits=value;}
			}

			public UIOptionsSet HideFromExchangeAddressList
			{
				get{return _hideFromExchangeAddressList;}
				set{_hideFromExchangeAddressList=value;}
			}

			public UIOptionsSet DowngradeHighPriorityMailBound
			{
				get{return _downgradeHighPriorityMailBound;}
				set{_downgradeHighPriorityMailBound=value;}
			}
		}
}
