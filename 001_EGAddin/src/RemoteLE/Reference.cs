using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace EGAddin.RemoteLE
{
	/// <summary>
	/// SOAP client proxy for the life expectancy web service, as a web reference makes it. Its
	/// address is the setting EGAddin_RemoteLE_XigniteRetirement, which the host program's .config
	/// sets.
	/// </summary>
	[WebServiceBinding(Name = "XigniteRetirementSoap", Namespace = "http://www.xignite.com/services/")]
	public class XigniteRetirement : SoapHttpClientProtocol
	{
		public XigniteRetirement()
		{
			this.Url = EGAddin.Properties.Settings.Default.EGAddin_RemoteLE_XigniteRetirement;
		}

		[SoapDocumentMethod("http://www.xignite.com/services/GetLifeExpectancy", RequestNamespace = "http://www.xignite.com/services/",
			ResponseNamespace = "http://www.xignite.com/services/", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
		public LifeExpectancy GetLifeExpectancy(int Age, Gender Gender)
		{
			object[] results = this.Invoke("GetLifeExpectancy", new object[] { Age, Gender });
			return (LifeExpectancy)results[0];
		}
	}

	[XmlType(Namespace = "http://www.xignite.com/services/")]
	public enum Gender
	{
		Male,
		Female
	}

	[XmlType(Namespace = "http://www.xignite.com/services/")]
	public enum OutcomeTypes
	{
		Success,
		RegistrationError,
		RequestError,
		SystemError
	}

	[XmlType(Namespace = "http://www.xignite.com/services/")]
	public class LifeExpectancy
	{
		public OutcomeTypes Outcome;
		public DeathProbability[] ProbabilityToDie;
	}

	/// <summary>One age of the table: of the cohort, how many are alive, how many die, and the probability to die that year.</summary>
	[XmlType(Namespace = "http://www.xignite.com/services/")]
	public class DeathProbability
	{
		public int Age;
		public int Alive;
		public int Dead;
		public double DieThatYear;
	}
}
