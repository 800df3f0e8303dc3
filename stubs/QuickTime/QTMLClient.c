/* Stand-in for QuickTime's native QTMLClient.dll: a plain stand-in so the program's own code runs;
   not the real QuickTime. It is an empty shared object: the program only checks that a library of
   this name loads; the calls it makes go to the managed QTMLClient class (QTMLClient.vb). */
