Class Script2exe
	Shared Sub Main(args As String())
		' "-f -" makes mawk read its program from stdin. Each argument follows as a data file,
		' passed whole as an argument of its own.
		Dim CommandLine As New List(Of String) From {"-f", "-"}
		Dim CommandName As String = "mawk.exe"
		Dim CommandVersion As String = " {1.3.3 Adaptation for MBCS (P. yedoensis R28) by KIMURA Koichi} "

		For Each arg As String In args
			CommandLine.Add(arg)
		Next
		' Written to stderr so stdout carries only the script's output.
		Console.Error.WriteLine(CommandName + CommandVersion + " expected for this EXE.")
		Dim CommandInfo As New ProcessStartInfo(CommandName, CommandLine)
		' Required for redirecting standard input.
		CommandInfo.UseShellExecute = False
		CommandInfo.RedirectStandardInput = True
		Dim proc As Process = Process.Start(CommandInfo)
		Try

			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("BEGIN{")
			proc.StandardInput.WriteLine("")
			' Not anchored, so any field containing a digit counts as a numeral.
			proc.StandardInput.WriteLine("fugo=""[0-9]+[a-zA-Z-]*""")
			proc.StandardInput.WriteLine("flag =1")
			proc.StandardInput.WriteLine("figpat=""[Ff][Ii][Gg][sS]*[.][ ]*[0-9]+[0-9A-Z]*( and )*[, 0-9A-Z]*""")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("}")
			proc.StandardInput.WriteLine("")
			' The first field of each line of these files becomes a stop word. They must come
			' before the text files in the arguments, since files are read in order. Lookup
			' lowercases the word, so entries must be lowercase.
			proc.StandardInput.WriteLine("FILENAME == ""NOISE.txt"" {delimiters[$1];}")
			proc.StandardInput.WriteLine("FILENAME == ""BIGNOISE.txt"" {delimiters[$1];}")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("FILENAME != ""NOISE.txt"" && FILENAME != ""BIGNOISE.txt"" {")
			proc.StandardInput.WriteLine("fig=$0")
			proc.StandardInput.WriteLine(" if( $0 ~ /rief Description of/){ flag= 0; }")
			proc.StandardInput.WriteLine(" if( $0 ~ /(hat is claimed is)|(Claims)/){ flag= 0; }")
			proc.StandardInput.WriteLine(" if( $0 ~ /(escription of the Preferred Embodiment)|(escription of Preferred Embodiment)|(Best Mode of)/){ flag= 1; }")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("flag =1")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("	 if( flag == 1){")
			proc.StandardInput.WriteLine("	        while(  match(fig,figpat)){")
			proc.StandardInput.WriteLine("                tmp = substr(fig,RSTART);")
			proc.StandardInput.WriteLine("                ")
			proc.StandardInput.WriteLine("                match(tmp,figpat);")
			proc.StandardInput.WriteLine("			zzz=substr(tmp,RSTART,RLENGTH);")
			proc.StandardInput.WriteLine("			gsub(/[sS]./,""."",zzz)")
			proc.StandardInput.WriteLine("			gsub(/ /,"""",zzz)")
			proc.StandardInput.WriteLine("			gsub(/and/,"","",zzz)")
			proc.StandardInput.WriteLine("			gsub(/,$/,"""",zzz)")
			proc.StandardInput.WriteLine("			if(match(zzz,/,/)){")
			proc.StandardInput.WriteLine("				nf=split(zzz,ff,/[.,]/);")
			proc.StandardInput.WriteLine("				for(i=2;i<=nf;i++){")
			proc.StandardInput.WriteLine("					match(ff[i],/[0-9]+/)")
			proc.StandardInput.WriteLine("					if(RLENGTH >= 2){")
			proc.StandardInput.WriteLine("						zuban[ ff[1] ""."" ff[i] ]")
			proc.StandardInput.WriteLine("					}else{")
			' One-digit figure numbers get a leading zero so their keys sort like two-digit ones:
			' "FIG.2,3" is stored as FIG.02 and FIG.03. The "\.0" removal before printing takes
			' the zero out again.
			proc.StandardInput.WriteLine("						zuban[ ff[1] "".0"" ff[i] ]")
			proc.StandardInput.WriteLine("					}")
			proc.StandardInput.WriteLine("				}")
			proc.StandardInput.WriteLine("			}else{")
			proc.StandardInput.WriteLine("				match(zzz,/[0-9]+/)")
			proc.StandardInput.WriteLine("				if(RLENGTH >= 2){")
			proc.StandardInput.WriteLine("       	         		zuban[zzz];")
			proc.StandardInput.WriteLine("				}else{")
			proc.StandardInput.WriteLine("					gsub(/\./,"".0"",zzz)")
			proc.StandardInput.WriteLine("	                		zuban[zzz];")
			proc.StandardInput.WriteLine("				}")
			proc.StandardInput.WriteLine("			} ")
			' Removing the reference just handled from fig makes the loop end; $0 keeps it.
			proc.StandardInput.WriteLine("                sub(figpat,"""",fig);")
			proc.StandardInput.WriteLine("       	 }")
			proc.StandardInput.WriteLine("	 }")
			proc.StandardInput.WriteLine("")
			' In an awk replacement "&" stands for the matched text, so each punctuation mark is
			' kept but surrounded by spaces and becomes a field of its own; assigning to $0
			' re-splits the fields.
			proc.StandardInput.WriteLine("    gsub(""[,\.;\(\)]"","" & "");")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("		b="""";a="""";				")
			proc.StandardInput.WriteLine("")
			' A modal verb is dropped together with the word after it.
			proc.StandardInput.WriteLine("    gsub(/(may|might|can|could|shall|should) [a-zA-Z]+ /,"" "");")
			proc.StandardInput.WriteLine("")
			' Fields are scanned right to left. b holds the numeral last met and a collects the
			' words before it, prepended so their order is kept. A stop word or another numeral
			' closes the pair and stores it.
			proc.StandardInput.WriteLine("	for(i=NF;i>=1;i--){")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("		if($i ~ fugo){")
			proc.StandardInput.WriteLine("				if( b != """"  && a !="""" ){")
			proc.StandardInput.WriteLine("					match(b,/^[0-9]+/);")
			proc.StandardInput.WriteLine("					a = b ""\t"" a b;")
			' The value is the count of leading digits in the numeral, which acomp uses as the
			' first sort key, so 9 comes before 10 and 10 before 100.
			proc.StandardInput.WriteLine("				 	aaa[a]=RLENGTH;")
			proc.StandardInput.WriteLine("					a="""";b="""";")
			proc.StandardInput.WriteLine("				}")
			proc.StandardInput.WriteLine("			b=$i;")
			proc.StandardInput.WriteLine("		} else {")
			proc.StandardInput.WriteLine("			if( !(tolower($i) in delimiters) ){")
			proc.StandardInput.WriteLine("				if( b != """" )")
			proc.StandardInput.WriteLine("					 a= $i "" "" a; ")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("			} else {")
			proc.StandardInput.WriteLine("				if( b != """"  && a !="""" ){")
			proc.StandardInput.WriteLine("					match(b,/^[0-9]+/);")
			proc.StandardInput.WriteLine("					a = b ""\t"" a  b;")
			proc.StandardInput.WriteLine("				 	aaa[a]=RLENGTH;")
			proc.StandardInput.WriteLine("				}")
			proc.StandardInput.WriteLine("		          b="""";a="""";				")
			proc.StandardInput.WriteLine("			}")
			proc.StandardInput.WriteLine("		}")
			proc.StandardInput.WriteLine("	}")
			proc.StandardInput.WriteLine("}")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("END{")
			proc.StandardInput.WriteLine("	n=1;")
			proc.StandardInput.WriteLine("	for( x in aaa){")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("		out[n++]=x;")
			proc.StandardInput.WriteLine("	}")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("	sort(out,1,n-1);")
			proc.StandardInput.WriteLine("	for(i=1;i<n;i++){")
			' Entries that mention a claim number are not printed.
			proc.StandardInput.WriteLine("		if(match(out[i],/[cC]laim[ 0-9]+/)){")
			proc.StandardInput.WriteLine("		}else{")
			proc.StandardInput.WriteLine("			print out[i];")
			proc.StandardInput.WriteLine("		}")
			proc.StandardInput.WriteLine("	}")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("print """"")
			proc.StandardInput.WriteLine("print ""========== FIGS ===============""")
			proc.StandardInput.WriteLine("print """"")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("delete aaa;")
			proc.StandardInput.WriteLine("	n=1")
			proc.StandardInput.WriteLine("	for( x in zuban){")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("		if(match(x,/[0-9]+/)){")
			proc.StandardInput.WriteLine("				y=substr(x,RSTART,RLENGTH);")
			' The first number is right-aligned in four columns so the plain string compare in
			' acomp orders by value: "   3 FIG.03" sorts before "  12 FIG.12" because a space
			' sorts before a digit.
			proc.StandardInput.WriteLine("				y=sprintf(""%4d"",y);")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("				out9[n++]=y "" "" x;")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("		}")
			proc.StandardInput.WriteLine("	}")
			proc.StandardInput.WriteLine("	sort(out9,1,n-1);")
			proc.StandardInput.WriteLine("	for(i=1;i<n;i++){")
			proc.StandardInput.WriteLine("			gsub(/\.0/,""."",out9[i]);")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("			print out9[i];")
			proc.StandardInput.WriteLine("	}")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("}")
			proc.StandardInput.WriteLine("")
			' Extra parameters after the spaces serve as local variables.
			proc.StandardInput.WriteLine("function swap(A,i,j,    t){")
			proc.StandardInput.WriteLine("        t=A[i];A[i] = A[j]; A[j] = t")
			proc.StandardInput.WriteLine("}")
			proc.StandardInput.WriteLine("function sort(A,l,r,    i,last){")
			proc.StandardInput.WriteLine("        if(l >= r) ")
			proc.StandardInput.WriteLine("                return")
			proc.StandardInput.WriteLine("        swap(A,l,l+int((r-l+1)*rand()))")
			proc.StandardInput.WriteLine("        last=l")
			proc.StandardInput.WriteLine("        for(i=l+1;i<=r;i++)")
			proc.StandardInput.WriteLine("                if( acomp(A[i],A[l]) ) ")
			proc.StandardInput.WriteLine("                        swap(A,++last,i)")
			proc.StandardInput.WriteLine("        swap(A,l,last)")
			proc.StandardInput.WriteLine("        sort(A,l,last-1)")
			proc.StandardInput.WriteLine("        sort(A,last+1,r)")
			proc.StandardInput.WriteLine("}")
			proc.StandardInput.WriteLine("function acomp(A,B,  la,aa,bb){")
			proc.StandardInput.WriteLine("		split(A,aa,""\t"")")
			proc.StandardInput.WriteLine("		split(B,bb,""\t"")")
			proc.StandardInput.WriteLine("	")
			proc.StandardInput.WriteLine("	if(index(A,""\t"")){")
			proc.StandardInput.WriteLine("        if(aaa[A] == aaa[B]){")
			' Same digit count and same numeral: the shorter entry comes first; otherwise plain
			' string order. Values without a tab, the figure list, use string order only.
			proc.StandardInput.WriteLine("		if ( aa[1] == bb[1] ) return (length(A) < length(B))")
			proc.StandardInput.WriteLine("		else return ( A < B)")
			proc.StandardInput.WriteLine("        }else    return (aaa[A] <  aaa[B])")
			proc.StandardInput.WriteLine("        ")
			proc.StandardInput.WriteLine("     }else{")
			proc.StandardInput.WriteLine("     ")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("     			return ( A < B)")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("")
			proc.StandardInput.WriteLine("     }")
			proc.StandardInput.WriteLine("}")
			' Closing stdin ends the program text, and mawk only starts processing after it.
			' Waiting for exit before closing would block forever.
			proc.StandardInput.Close()
			proc.WaitForExit()
		Finally
			If proc IsNot Nothing Then
				proc.Dispose()
			End If

		End Try
	End Sub
End Class
