/*
 * Program entry point for a command-line batch tool, driven by positional arguments: batch type,
 * caller key, account number, then an optional file path and an optional output report path. It
 * checks the key and parses the arguments into the shared Globals instance, then validates input
 * for the chosen batch type. Upload and organizer batches clear the old status report, check that
 * the account has a portal, log in and process the files. Client-create batches clear their report
 * and run client creation. Every path ends in Environment.Exit, so the exit code is how callers
 * learn the result.
 */
#region

using System;
using System.Linq;
using System.Windows.Forms;
using SFP.classes;

#endregion

namespace SFP
{
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            // Starts as UnknownError so that a batch type with no validator falls out at the
            // Success check below.
            var exitCode = ExitCode.UnknownError;
            // The log is cleared first, so it only ever covers the current run.
            Logger.Instance.DeleteLog();
            var argsString = "";
            for (var i = 0; i < args.Length; i++)
            {
                // Argument index 1 is the caller key, so it is masked as **** in the log; all
                // other arguments are logged as given.
                argsString += (i == 1 ? "****" : args[i]) + " ";
            }
            Logger.Instance.Log(DateTime.Now + " SFP.exe has been called with these parameters: " + argsString);
            try
            {
                //check that the caller passed the expected key
                if (!args[1].Equals("<CALLER_KEY>&") && !args[1].Equals("<CALLER_KEY>"))
                {
                    // This logs IDontKnowYou, but the process exits with a plain 1.
                    Logger.Instance.Log("Exiting with Code " + ExitCode.IDontKnowYou);
                    Environment.Exit(1);
                } 
                else
                {
                    try
                    {
                        // Enum.ToObject does not check that the number names a member, so any
                        // integer is accepted here; a non-numeric args[0] throws and is caught
                        // below, exiting with InvalidInputParms.
                        Globals.Instance.batchType = (BatchType)Enum.ToObject(typeof(BatchType), Convert.ToInt32(args[0]));
                        try 
                        {
                            // A missing or non-numeric args[2] throws, and that ends the run with
                            // InvalidInputParms after the user is shown the setup message.
                            Globals.Instance.AcctNum = Convert.ToInt32(args[2]);
                        } 
                        catch (Exception)
                        {
                            PortalError.Execute("Please go to Setup->ERO and enter a valid account number.", ExitCode.InvalidInputParms);
                            Logger.Instance.Log("Exiting with Error code: " + (int)ExitCode.InvalidInputParms + " (invalid or no account number)");
                            Environment.Exit((int)ExitCode.InvalidInputParms);
                        }
                        string filePath = null;
                        //did they pass the file path argument?
                        if (args.Count() > 3)
                        {
                            // args[3] and args[4] are optional; without args[3], filePath stays
                            // null and is passed to the validators as null.
                            filePath = args[3].ToString();
                        }
                        if (args.Count() > 4)
                        {
                            Globals.Instance.OutputReportPath = args[4].ToString();
                        }
                        Logger.Instance.Log("Output report path: " + Globals.Instance.OutputReportPath);

                        //validate the input for the selected batch type
                        if (Globals.Instance.batchType == BatchType.Organizers || Globals.Instance.batchType == BatchType.FileUpload)
                        {
                            exitCode = Globals.Instance.ValidateUploadFileInput(filePath);
                        } 
                        else if (Globals.Instance.batchType == BatchType.ClientCreate)
                        {
                            // Any batch type other than these three keeps exitCode at UnknownError
                            // and is stopped by the check below.
                            exitCode = Globals.Instance.ValidateClientCreateInput(filePath);
                        }
                        if (exitCode != ExitCode.Success)
                        {
                            Logger.Instance.Log("Exiting with Code " + exitCode);
                            Environment.Exit((int)exitCode);
                        }
                    }
                    catch (Exception excp)
                    {
                        Logger.Instance.Log("Exception:  " + excp.Message + " " + (excp.InnerException != null ? excp.InnerException.Message : ""));
                        Environment.Exit((int)ExitCode.InvalidInputParms);
                    }
                        //render the forms so there is a nice look and feel
                    Application.EnableVisualStyles();
                    // This must run before any window is created, which is why it comes before any
                    // processing that can show a form.
                    Application.SetCompatibleTextRenderingDefault(false);

                    if (Globals.Instance.batchType == BatchType.Organizers || Globals.Instance.batchType == BatchType.FileUpload)
                    {
                        //Delete the previous status report and save the unprocessed files
                        try
                        {
                            if (Globals.Instance.batchType == BatchType.Organizers)
                            {
                                new statusReport().DeleteOrganizerReport();
                            } 
                            else
                            {
                                new statusReport().DeleteFileUploadReport();
                            }
                            // A failure while clearing the report or saving is only logged;
                            // processing still goes on, and its result replaces this UnknownError.
                            Globals.Instance.SaveUnproccessedToFile();
                        }
                        catch (Exception excp)
                        {
                            Logger.Instance.Log("Exception:  " + excp.Message + " " + (excp.InnerException != null ? excp.InnerException.Message : ""));
                            exitCode = ExitCode.UnknownError;
                        }
                   
                        //check for an SFP portal
                        //login
                        //process the files
                        try
                        {
                            // The wait cursor covers only the portal lookup and is cleared on
                            // every branch, including the exception path.
                            Application.UseWaitCursor = true;
                            if (Utility.AccountHasPortal())
                            {
                                Application.UseWaitCursor = false;
                                // The files are processed only when login returns Success; any
                                // other login code becomes the exit code.
                                exitCode = Login.Execute();
                                if (exitCode == ExitCode.Success)
                                {
                                    if (Globals.Instance.batchType == BatchType.Organizers)
                                    {
                                        exitCode = ProcessOrganizers.Execute();
                                    }
                                    else
                                    {
                                        exitCode = ProcessUploadFiles.Execute();
                                    }
                                }
                            } 
                            else
                            {
                                Application.UseWaitCursor = false;
                                exitCode = ExitCode.AccountHasNoPortal;
                                PortalError.Execute("No SecureFilePro portal found for account number " + Globals.Instance.AcctNum + ".", exitCode);
                            }
                        }
                        catch (Exception excp)
                        {
                            Application.UseWaitCursor = false;
                            // Any exception from the portal check, login or processing is reported
                            // as WebServiceUnavailable, whatever its actual cause.
                            exitCode = ExitCode.WebServiceUnavailable;
                            Logger.Instance.Log("Exception:  " + excp.Message + " " + (excp.InnerException != null ? excp.InnerException.Message : ""));
                            PortalError.Execute(excp.Message, exitCode);
                        }
                        finally
                        {
                            Logger.Instance.Log("Exiting with Code " + exitCode);
                            // Exiting in finally means upload and organizer runs never reach the
                            // client-create block below.
                            Environment.Exit((int)exitCode);
                        }
                    }

                    if (Globals.Instance.batchType == BatchType.ClientCreate)
                    {
                        try
                        {
                            new statusReport().DeleteClientCreateReport();

                            exitCode = ProcessClientCreate.Execute();
                        }
                        catch (Exception excp)
                        {
                                    Application.UseWaitCursor = false;
                                    exitCode = ExitCode.UnknownError;
                                    Logger.Instance.Log("Exception:  " + excp.Message + " " + (excp.InnerException != null ? excp.InnerException.Message : ""));
                                    PortalError.Execute(excp.Message, exitCode);
                        }
                        finally
                        {
                            Logger.Instance.Log("Exiting with Code " + exitCode);
                            Environment.Exit((int)exitCode);
                        }
                    }
                }
            }
            catch
            {
                // This is reached, for example, when fewer than two arguments are given and
                // args[1] throws; the user sees the account-number message along with the current
                // exitCode.
                PortalError.Execute("Please go to Setup->ERO and enter a valid account number.", exitCode);
            }
            finally
            {
                // Any path that gets this far without exiting earlier ends with InvalidInputParms.
                Environment.Exit((int)ExitCode.InvalidInputParms);
            }
        }
    }
}
