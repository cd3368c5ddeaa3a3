/* %charact(dsn=, lib=, catobs=) describes the data sets of a library:
     dsn=    one data set of the library, or _ALL_ for all of them
     lib=    the library
     catobs= the most observations listed for extreme and for missing values
   For each data set it lists the variables, summary statistics of the numeric ones, the most
   frequent values of the character ones, and the observations with extreme or missing values.
   The library and the data sets it described stay in &charact_lib and &charact_members. */
%macro _charact1(lib, member, catobs);
    %local numvars charvars nnum nchar;
    %let numvars = ;
    %let charvars = ;
    title "Characteristics of &lib..&member";

    title2 "Variables";
    proc contents data=&lib..&member varnum;
    run;

    proc sql noprint;
        select name into :numvars separated by ' ' from dictionary.columns
            where libname = "&lib" and memname = "&member" and type = 'num';
        %let nnum = &sqlobs;
        select name into :charvars separated by ' ' from dictionary.columns
            where libname = "&lib" and memname = "&member" and type = 'char';
        %let nchar = &sqlobs;
    quit;

    %if &nnum > 0 %then %do;
        title2 "Summary statistics of the numeric variables";
        proc means data=&lib..&member n nmiss mean std min max maxdec=2;
            var &numvars;
        run;

        title2 "Extreme values (at most &catobs observations)";
        ods select ExtremeObs;
        proc univariate data=&lib..&member nextrobs=&catobs;
            var &numvars;
        run;
    %end;

    %if &nchar > 0 %then %do;
        title2 "Most frequent values of the character variables";
        proc freq data=&lib..&member order=freq;
            tables &charvars / missing maxlevels=10;
        run;
    %end;

    title2 "Observations with missing values (at most &catobs)";
    data work._charact_missing;
        set &lib..&member;
        if cmiss(of _all_) > 0;
    run;
    proc print data=work._charact_missing(obs=&catobs);
    run;

    title;
%mend _charact1;

%macro charact(dsn=_ALL_, lib=WORK, catobs=30);
    %global charact_lib charact_members;
    %local i;
    %let charact_lib = %upcase(&lib);
    %let charact_members = ;
    %if %upcase(&dsn) = _ALL_ %then %do;
        proc sql noprint;
            select memname into :charact_members separated by ' ' from dictionary.tables
                where libname = "&charact_lib" and memtype = 'DATA';
        quit;
    %end;
    %else %let charact_members = %upcase(&dsn);

    %do i = 1 %to %sysfunc(countw(&charact_members, %str( )));
        %_charact1(&charact_lib, %scan(&charact_members, &i, %str( )), &catobs);
    %end;
%mend charact;
