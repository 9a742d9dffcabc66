/*
 * Times an operation when the GwsInterface is in verbose mode: the constructor starts a stopwatch,
 * and PrintTiming stops it and prints the elapsed seconds through PrintLine, using the
 * constructor's message as a format string whose {0} receives the seconds. When not verbose no
 * stopwatch exists and PrintTiming does nothing.
 */
using System;
using System.Diagnostics;

namespace Renritor.Map.Gws
{
   internal class    TimingReporter
   {
      private GwsInterface   myGwsInterface;
      private string         myMessage;
      private Stopwatch      myStopWatch;

      public TimingReporter(GwsInterface gwsInterface, string message)
      {
         myGwsInterface = gwsInterface;
         myMessage = message;

         // Verbose is read only here, so changing it afterwards does not affect this reporter.
         if (true == myGwsInterface.Verbose)
         {
            myStopWatch = new Stopwatch();
            myStopWatch.Start();
         }
         else
         {
            myStopWatch = null;
         }
      }

      public void         PrintTiming()
      {
         if (null == myStopWatch)
            return;

         myStopWatch.Stop();

         double             elapsed;
         TimeSpan           timeSpan;

         // TotalSeconds is a double-precision floating-point type...
         timeSpan = myStopWatch.Elapsed;
         elapsed = timeSpan.TotalSeconds;

         myGwsInterface.PrintLine( string.Format( myMessage, elapsed.ToString() ) );
      }
   }
}
