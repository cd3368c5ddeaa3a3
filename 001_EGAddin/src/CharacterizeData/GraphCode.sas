/* Chart for the data sets that %charact described: the number of observations of each. */
proc sql;
    create table work._charact_sizes as
        select memname, nobs from dictionary.tables
        where libname = "&charact_lib" and findw("&charact_members", trim(memname)) > 0;
quit;

title "Observations in each data set of &charact_lib";
proc gchart data=work._charact_sizes;
    hbar memname / sumvar=nobs;
run;
quit;
title;
