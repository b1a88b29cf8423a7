/*
 * Carries text lines one way over a named pipe: the server writes commands and the client reads
 * them. Client.Open starts a background thread that connects, reads line by line and raises
 * Received once for each line. Server.Open waits for a client connection on a thread-pool thread.
 * Server.Send writes each command on the pool, and Close disconnects and disposes the pipe. All
 * state is held in static fields, so Open must run before Send or Close, and there is one client
 * and one server per process.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.IO.Pipes;
using System.Threading;
using ValreRa.NetzFrame.Events;
using ValreRa.NetzFrame.Syztem;


namespace ValreRa.NetzFrame.Comm
{
  [Serializable]
  public static class NamedPipe
    {
      [Serializable]
      public static class Client
        {
          /// <summary>
          /// Read by the reader thread before the first read and after each IOException; Close
          /// clears it.
          /// </summary>
          private static bool mRun = true;

          private static NamedPipeClientStream mpc;
          private static StreamReader msr;
          private static Thread mt;

          /// <summary>
          /// Handlers get each line by reference.
          /// </summary>
          private static VoidStringParamEventHandlerRef mReceived;
          public static event VoidStringParamEventHandlerRef Received
            {
              add { mReceived += value; }
              remove { mReceived -= value; }
            }

          public static void Open(String host, String pipeName)
            {
              mRun = true;
              // In only, because this side never writes.
              mpc = new NamedPipeClientStream(host, pipeName, PipeDirection.In);
              msr = new StreamReader(mpc);

              mt = new Thread(Looper);
              mt.Name = "NamedPipe.Client-Thread";
              mt.IsBackground = true;
              mt.Start("OPEN");
            }

          public static void Close()
            {
              mRun = false;
            }

          private static void Looper(Object o)
            {
              try
                {
                  // Blocks until the server end of the pipe exists.
                  mpc.Connect();

                  while (mRun)
                    {
                      try
                        {
                          String s;
                          // ReadLine returns null at end of stream, and the break that follows
                          // ends the thread.
                          while ((s = msr.ReadLine()) != null)
                            {
                              Debug.WriteLine("NamedPipe.Client message: " + s);
                              if (mReceived != null) mReceived(ref s);
                            }
                          break;
                        }
                      catch (IOException)
                        {
                          // Reconnects the same stream; the outer loop then re-checks mRun before
                          // reading again.
                          mpc.Connect();
                        }
                    }

                  msr.Dispose();
                  mpc.Dispose();
                }
              catch (Exception e)
                {
                  Xception.ShowErrorReport(e);
                }
            }
        }

      [Serializable]
      public static class Server
        {
          private static bool mRun = true;

          private static NamedPipeServerStream mps;
          private static StreamWriter msw;

          public static void Open(String pipeName)
            {
              mRun = true;

              mps = new NamedPipeServerStream(pipeName, PipeDirection.Out);
              msw = new StreamWriter(mps);

              // Runs on the pool, so Open returns before any client connects.
              ThreadPool.QueueUserWorkItem(Connect, "OPEN");
            }

          private static void Connect(Object o)
            {
              while (mRun)
                {
                  try
                    {
                      mps.WaitForConnection();
                      // Each WriteLine then reaches the client without an explicit Flush.
                      msw.AutoFlush = true;
                      break;
                    }
                  catch (IOException)
                    {
                      // Drops the failed connection so the next WaitForConnection can start over.
                      mps.Disconnect();
                    }
                  catch (Exception e)
                    {
                      Xception.ShowErrorReport(e);
                    }
                }
            }

          public static void Send(String command)
            {
              // Runs on the pool so the caller never blocks; queued commands may be written in any
              // order.
              ThreadPool.QueueUserWorkItem(Send, command);
            }

          private static void Send(Object o)
            {
              try
                {
                  // The lock keeps lines from concurrent sends from interleaving.
                  lock (msw) msw.WriteLine(C.Typ<String>(o));
                }
              catch (Exception e)
                {
                  Xception.ShowErrorReport(e);
                }
            }

          public static void Close()
            {
              // Waits for a line still being written, whose flush would fail on a disconnected pipe.
              lock (msw) if (mps.IsConnected) mps.Disconnect();
              // Stops Connect from retrying after the pipe is disposed.
              mRun = false;
              mps.Dispose();
            }
        }
    }
}
