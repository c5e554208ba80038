using System;
using System.Linq;
using System.Net;
using Ellerix.Proxies;
using Ellerix.Proxies.Powershell;
using Microsoft.VisualBasic.CompilerServices;
/// <summary>
/// Holds the proxy client and the session ID that every script call reuses.
/// </summary>
public abstract class ProxyScriptRunner // Script call handler class specifically for any script calls that don't have a current controlled handling method in the Proxy Client
{
	// Link to the actual operation handler that uses ProxyWeb to actually perfrom Powershell operations on a Server.
	// This is continually repeated as a constant through each script call
	protected ProxyClient _Proxy;

	// Link to the ProxyID of the Powershell Management Session on the Ellerix Powershell Proxy Server (Begins from Login operation)
	// This is continually repeated as a constant through each script call
	protected Guid _proxyID;

	// Constructor requires user to pass-in the Proxy Management Client infrastructure
	public ProxyScriptRunner(Guid SessionID, ProxyClient client)
	{
		// Both values are stored as given without any check, so a null client fails only on the
		// first RunScript call, where it is caught and returned.
		_proxyID = SessionID;
		_Proxy = client;
	}

	// Function to implement a script call to the Ellerix Powershell Proxy Server.
	// Script - The actual powershell script to call, since the parameters have been moved into $args and not expanded into named PRMs
	public abstract object RunScript(string script);
}
/// <summary>
/// Runs scripts against the MSOL endpoint; the result conversion matches the Exchange runner
/// exactly.
/// </summary>
public class EllerixMSOProxyScriptRunner : ProxyScriptRunner // Script call handler class specifically for any script calls that don't have a current controlled handling method in the Proxy Client
{
	// Script call wrapper for custom PowerShell script on the proxy server
	public EllerixMSOProxyScriptRunner(Guid SessionID, ProxyClient client) : base(SessionID, client)
	{
	}

	public override object RunScript(string script)
	{
		// Stays null only when a branch assigns a null value, such as a core type whose value is
		// null.
		object functionReturn = default;
		try
		{
			Return Result = _Proxy.CallMSOLPowershellScript(_proxyID, script, true);
			if (Result.Code == HttpStatusCode.OK)
			{
				// Branch order matters: a value that reports itself as a core type is returned
				// before the enum, list and enumerable checks are tried.
				if (Result.Value.IsCoreType)
				{
					functionReturn = Result.Value.ToCoreType().Value;
				}
				else if (Result.Value is EnumType)
				{
					functionReturn = ((EnumType)Result.Value).EnumValue;
				}
				else if (Result.Value.IsComplexList)
				{
					// Every element must be a core type, otherwise nothing is converted; an empty
					// list passes All and returns an empty object array.
					if (Result.Value.ToComplexList().All(__ => __.IsCoreType))
					{
						// The list is read twice, once for the check and once for the conversion,
						// and the result is always an object[] whatever the element types.
						functionReturn = Result.Value.ToComplexList().Select(__ => __.ToCoreType().Value).ToArray();
					}
					else
					{
						// The exception is returned as the value, not thrown, so callers must
						// check whether the result is an Exception.
						functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "' that does not consist of core types.");
					}
				}
				else if (Result.Value.IsComplexEnumerable)
				{
					if (Result.Value.ToComplexEnumerable().All(__ => __.IsCoreType))
					{
						functionReturn = Result.Value.ToComplexEnumerable().Select(__ => __.ToCoreType().Value).ToArray();
					}
					else
					{
						functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "' that does not consist of core types.");
					}
				}
				else
				{
					functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "'");
				}
			}
			else
			{
				// Any status other than OK yields this generic exception, and the status code
				// itself is not passed back.
				functionReturn = new Exception("An error occurred communicating with the Ellerix Powershell Proxy.");
			}
		}
		catch (Exception ex)
		{
			// Sets and then clears the Visual Basic runtime error state, so the caught exception
			// becomes the return value and nothing propagates to the caller.
			ProjectData.SetProjectError(ex);
			functionReturn = ex;
			ProjectData.ClearProjectError();
		}

		return functionReturn;
	}
}
/// <summary>
/// Runs scripts against the Exchange endpoint; only the proxy call differs from the MSOL runner.
/// </summary>
public class EllerixEXOProxyScriptRunner : ProxyScriptRunner // Script call handler class specifically for any script calls that don't have a current controlled handling method in the Proxy Client
{
	// Script call wrapper for custom PowerShell script on the proxy server
	public EllerixEXOProxyScriptRunner(Guid SessionID, ProxyClient client) : base(SessionID, client)
	{
	}

	public override object RunScript(string script)
	{
		object functionReturn = default;
		try
		{
			// The same conversion rules as the MSOL runner apply below, so changes to one should
			// be mirrored in the other.
			Return Result = _Proxy.CallExchangePowershellScript(_proxyID, script, true);
			if (Result.Code == HttpStatusCode.OK)
			{
				if (Result.Value.IsCoreType)
				{
					functionReturn = Result.Value.ToCoreType().Value;
				}
				else if (Result.Value is EnumType)
				{
					functionReturn = ((EnumType)Result.Value).EnumValue;
				}
				else if (Result.Value.IsComplexList)
				{
					if (Result.Value.ToComplexList().All(__ => __.IsCoreType))
					{
						functionReturn = Result.Value.ToComplexList().Select(__ => __.ToCoreType().Value).ToArray();
					}
					else
					{
						functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "' that does not consist of core types.");
					}
				}
				else if (Result.Value.IsComplexEnumerable)
				{
					if (Result.Value.ToComplexEnumerable().All(__ => __.IsCoreType))
					{
						functionReturn = Result.Value.ToComplexEnumerable().Select(__ => __.ToCoreType().Value).ToArray();
					}
					else
					{
						functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "' that does not consist of core types.");
					}
				}
				else
				{
					functionReturn = new NotSupportedException("The return type from the powershell script cannot be converted to a compatible return type.  Script call resulted in return object of '" + Result.Value.GetType().ToString() + "'");
				}
			}
			else
			{
				functionReturn = new Exception("An error occurred communicating with the Ellerix Powershell Proxy.");
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			functionReturn = ex;
			ProjectData.ClearProjectError();
		}

		return functionReturn;
	}
}
