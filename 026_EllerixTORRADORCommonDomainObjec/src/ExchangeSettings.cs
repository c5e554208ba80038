/*
 * Acts as the root of the Exchange settings. It holds the general properties and the Exchange 2007
 * properties and creates both in its constructor, so a new object has non-null children.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{

		[Serializable]
		 public class ExchangeSettings
		{
			private ExchangeGeneralProperties _generalSettings;
			private Exchange2007Properties _exchange2007RelatedProperties;

			public ExchangeSettings()
			{
				_generalSettings = new ExchangeGeneralProperties();
				_exchange2007RelatedProperties = new Exchange2007Properties();
			}


			public ExchangeGeneralProperties GeneralSettings
			{
				get{return _generalSettings;}
				set{_generalSettings=value;}
			}

			public Exchange2007Properties Exchange2007RelatedProperties
			{
				get{return _exchange2007RelatedProperties;}
				set{_exchange2007RelatedProperties=value;}
			}
		}
}
