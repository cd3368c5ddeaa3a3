/* Pay-off graph: for each loan in work.pfj, the OUTSUM= data set written by PROC LOAN above,
   the amount borrowed and the total interest paid over the life of the loan. */
data work.pfjgraph;
    set work.pfj;
    length Part $10;
    Part = 'Principal'; Paid = amount; output;
    Part = 'Interest';  Paid = interest; output;
run;

title 'Loan pay-off';
proc gchart data=work.pfjgraph;
    hbar label / sumvar=Paid subgroup=Part sum;
run;
quit;
title;
